Imports VB = Microsoft.VisualBasic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmChangePoints
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.fraAtts = New System.Windows.Forms.GroupBox
        Me.dtTime = New System.Windows.Forms.DateTimePicker
        Me.cmbSubType = New System.Windows.Forms.ComboBox
        Me.dtDate = New System.Windows.Forms.DateTimePicker
        Me.txtLabel = New System.Windows.Forms.TextBox
        Me.chkPointtype = New System.Windows.Forms.CheckBox
        Me.chkLabel = New System.Windows.Forms.CheckBox
        Me.chkTime = New System.Windows.Forms.CheckBox
        Me.chkDate = New System.Windows.Forms.CheckBox
        Me.chkSpeed = New System.Windows.Forms.CheckBox
        Me.chkAngle = New System.Windows.Forms.CheckBox
        Me.chkName = New System.Windows.Forms.CheckBox
        Me.TextBox1_PointName = New System.Windows.Forms.TextBox
        Me.TextBox2_PointAngle = New System.Windows.Forms.TextBox
        Me.TextBox3_PointSpeed = New System.Windows.Forms.TextBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraAtts.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraAtts
        '
        Me.fraAtts.BackColor = System.Drawing.SystemColors.Control
        Me.fraAtts.Controls.Add(Me.dtTime)
        Me.fraAtts.Controls.Add(Me.cmbSubType)
        Me.fraAtts.Controls.Add(Me.dtDate)
        Me.fraAtts.Controls.Add(Me.txtLabel)
        Me.fraAtts.Controls.Add(Me.chkPointtype)
        Me.fraAtts.Controls.Add(Me.chkLabel)
        Me.fraAtts.Controls.Add(Me.chkTime)
        Me.fraAtts.Controls.Add(Me.chkDate)
        Me.fraAtts.Controls.Add(Me.chkSpeed)
        Me.fraAtts.Controls.Add(Me.chkAngle)
        Me.fraAtts.Controls.Add(Me.chkName)
        Me.fraAtts.Controls.Add(Me.TextBox1_PointName)
        Me.fraAtts.Controls.Add(Me.TextBox2_PointAngle)
        Me.fraAtts.Controls.Add(Me.TextBox3_PointSpeed)
        Me.fraAtts.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraAtts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraAtts.Location = New System.Drawing.Point(15, 113)
        Me.fraAtts.Name = "fraAtts"
        Me.fraAtts.Padding = New System.Windows.Forms.Padding(0)
        Me.fraAtts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraAtts.Size = New System.Drawing.Size(297, 200)
        Me.fraAtts.TabIndex = 0
        Me.fraAtts.TabStop = False
        '
        'dtTime
        '
        Me.dtTime.CustomFormat = "HHmm"
        Me.dtTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtTime.Location = New System.Drawing.Point(121, 168)
        Me.dtTime.Name = "dtTime"
        Me.dtTime.ShowUpDown = True
        Me.dtTime.Size = New System.Drawing.Size(165, 20)
        Me.dtTime.TabIndex = 13
        '
        'cmbSubType
        '
        Me.cmbSubType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSubType.FormattingEnabled = True
        Me.cmbSubType.Location = New System.Drawing.Point(121, 13)
        Me.cmbSubType.Name = "cmbSubType"
        Me.cmbSubType.Size = New System.Drawing.Size(164, 22)
        Me.cmbSubType.TabIndex = 1
        '
        'dtDate
        '
        Me.dtDate.CustomFormat = "yyyyMMdd"
        Me.dtDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtDate.Location = New System.Drawing.Point(121, 142)
        Me.dtDate.Name = "dtDate"
        Me.dtDate.Size = New System.Drawing.Size(165, 20)
        Me.dtDate.TabIndex = 11
        '
        'txtLabel
        '
        Me.txtLabel.AcceptsReturn = True
        Me.txtLabel.BackColor = System.Drawing.SystemColors.Window
        Me.txtLabel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLabel.Location = New System.Drawing.Point(120, 38)
        Me.txtLabel.MaxLength = 0
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLabel.Size = New System.Drawing.Size(166, 20)
        Me.txtLabel.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.txtLabel, "Enter point label")
        '
        'chkPointtype
        '
        Me.chkPointtype.BackColor = System.Drawing.SystemColors.Control
        Me.chkPointtype.Checked = True
        Me.chkPointtype.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPointtype.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkPointtype.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPointtype.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPointtype.Location = New System.Drawing.Point(8, 8)
        Me.chkPointtype.Name = "chkPointtype"
        Me.chkPointtype.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkPointtype.Size = New System.Drawing.Size(105, 25)
        Me.chkPointtype.TabIndex = 0
        Me.chkPointtype.Text = "Firepoint Type:"
        Me.chkPointtype.UseVisualStyleBackColor = False
        '
        'chkLabel
        '
        Me.chkLabel.BackColor = System.Drawing.SystemColors.Control
        Me.chkLabel.Checked = True
        Me.chkLabel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLabel.Location = New System.Drawing.Point(8, 35)
        Me.chkLabel.Name = "chkLabel"
        Me.chkLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkLabel.Size = New System.Drawing.Size(105, 25)
        Me.chkLabel.TabIndex = 2
        Me.chkLabel.Text = "Label:"
        Me.chkLabel.UseVisualStyleBackColor = False
        '
        'chkTime
        '
        Me.chkTime.BackColor = System.Drawing.SystemColors.Control
        Me.chkTime.Checked = True
        Me.chkTime.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTime.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTime.Location = New System.Drawing.Point(8, 168)
        Me.chkTime.Name = "chkTime"
        Me.chkTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTime.Size = New System.Drawing.Size(105, 25)
        Me.chkTime.TabIndex = 12
        Me.chkTime.Text = "Time:"
        Me.chkTime.UseVisualStyleBackColor = False
        '
        'chkDate
        '
        Me.chkDate.BackColor = System.Drawing.SystemColors.Control
        Me.chkDate.Checked = True
        Me.chkDate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDate.Location = New System.Drawing.Point(8, 142)
        Me.chkDate.Name = "chkDate"
        Me.chkDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDate.Size = New System.Drawing.Size(105, 25)
        Me.chkDate.TabIndex = 10
        Me.chkDate.Text = "Date:"
        Me.chkDate.UseVisualStyleBackColor = False
        '
        'chkSpeed
        '
        Me.chkSpeed.BackColor = System.Drawing.SystemColors.Control
        Me.chkSpeed.Checked = True
        Me.chkSpeed.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSpeed.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSpeed.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSpeed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSpeed.Location = New System.Drawing.Point(8, 115)
        Me.chkSpeed.Name = "chkSpeed"
        Me.chkSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSpeed.Size = New System.Drawing.Size(105, 25)
        Me.chkSpeed.TabIndex = 8
        Me.chkSpeed.Text = "Speed:"
        Me.chkSpeed.UseVisualStyleBackColor = False
        '
        'chkAngle
        '
        Me.chkAngle.BackColor = System.Drawing.SystemColors.Control
        Me.chkAngle.Checked = True
        Me.chkAngle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAngle.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAngle.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAngle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAngle.Location = New System.Drawing.Point(8, 88)
        Me.chkAngle.Name = "chkAngle"
        Me.chkAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAngle.Size = New System.Drawing.Size(105, 25)
        Me.chkAngle.TabIndex = 6
        Me.chkAngle.Text = "Angle:"
        Me.chkAngle.UseVisualStyleBackColor = False
        '
        'chkName
        '
        Me.chkName.BackColor = System.Drawing.SystemColors.Control
        Me.chkName.Checked = True
        Me.chkName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkName.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkName.Location = New System.Drawing.Point(8, 62)
        Me.chkName.Name = "chkName"
        Me.chkName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkName.Size = New System.Drawing.Size(105, 25)
        Me.chkName.TabIndex = 4
        Me.chkName.Text = "Name:"
        Me.chkName.UseVisualStyleBackColor = False
        '
        'TextBox1_PointName
        '
        Me.TextBox1_PointName.AcceptsReturn = True
        Me.TextBox1_PointName.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox1_PointName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox1_PointName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1_PointName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox1_PointName.Location = New System.Drawing.Point(120, 65)
        Me.TextBox1_PointName.MaxLength = 0
        Me.TextBox1_PointName.Name = "TextBox1_PointName"
        Me.TextBox1_PointName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox1_PointName.Size = New System.Drawing.Size(166, 20)
        Me.TextBox1_PointName.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.TextBox1_PointName, "Enter point name")
        '
        'TextBox2_PointAngle
        '
        Me.TextBox2_PointAngle.AcceptsReturn = True
        Me.TextBox2_PointAngle.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox2_PointAngle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox2_PointAngle.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox2_PointAngle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox2_PointAngle.Location = New System.Drawing.Point(120, 91)
        Me.TextBox2_PointAngle.MaxLength = 0
        Me.TextBox2_PointAngle.Name = "TextBox2_PointAngle"
        Me.TextBox2_PointAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox2_PointAngle.Size = New System.Drawing.Size(166, 20)
        Me.TextBox2_PointAngle.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.TextBox2_PointAngle, "Degrees, clockwise from North")
        '
        'TextBox3_PointSpeed
        '
        Me.TextBox3_PointSpeed.AcceptsReturn = True
        Me.TextBox3_PointSpeed.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox3_PointSpeed.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox3_PointSpeed.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox3_PointSpeed.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox3_PointSpeed.Location = New System.Drawing.Point(120, 118)
        Me.TextBox3_PointSpeed.MaxLength = 0
        Me.TextBox3_PointSpeed.Name = "TextBox3_PointSpeed"
        Me.TextBox3_PointSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox3_PointSpeed.Size = New System.Drawing.Size(166, 20)
        Me.TextBox3_PointSpeed.TabIndex = 9
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(324, 152)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(81, 27)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.cmdCancel, "Do not save settings")
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(324, 120)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(81, 27)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.ToolTip1.SetToolTip(Me.cmdOK, "Save settings and close")
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(12, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(377, 53)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "If you want to retain the existing values for one or more fields, uncheck the box" & _
            " next to the field name.  The values in the unchecked fields will not be changed" & _
            "."
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(377, 49)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "This command lets you set the FirePoint type and other attributes of the currentl" & _
            "y selected FIMT FirePoint features.  The values you enter here will be applied t" & _
            "o all of the selected FirePoints."
        '
        'frmChangePoints
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(419, 339)
        Me.ControlBox = False
        Me.Controls.Add(Me.fraAtts)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmChangePoints"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmChangePoints"
        Me.fraAtts.ResumeLayout(False)
        Me.fraAtts.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents fraAtts As System.Windows.Forms.GroupBox
    Friend WithEvents cmbSubType As System.Windows.Forms.ComboBox
    Public WithEvents txtLabel As System.Windows.Forms.TextBox
    Public WithEvents chkPointtype As System.Windows.Forms.CheckBox
    Public WithEvents chkLabel As System.Windows.Forms.CheckBox
    Public WithEvents chkTime As System.Windows.Forms.CheckBox
    Public WithEvents chkDate As System.Windows.Forms.CheckBox
    Public WithEvents chkSpeed As System.Windows.Forms.CheckBox
    Public WithEvents chkAngle As System.Windows.Forms.CheckBox
    Public WithEvents chkName As System.Windows.Forms.CheckBox
    Public WithEvents TextBox1_PointName As System.Windows.Forms.TextBox
    Public WithEvents TextBox2_PointAngle As System.Windows.Forms.TextBox
    Public WithEvents TextBox3_PointSpeed As System.Windows.Forms.TextBox
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtDate As System.Windows.Forms.DateTimePicker
#End Region
End Class
