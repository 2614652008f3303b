<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFPAttributes
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdAssignTo = New System.Windows.Forms.Button()
        Me.cmdMetaData = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbSubType = New System.Windows.Forms.ComboBox()
        Me.TextBox0_PointLabel = New System.Windows.Forms.TextBox()
        Me.Label0_FirePointType = New System.Windows.Forms.Label()
        Me.Label0_PointLabel = New System.Windows.Forms.Label()
        Me.Label_2_PointAngle = New System.Windows.Forms.Label()
        Me.Label_1_PointName = New System.Windows.Forms.Label()
        Me.Label_5_PointTime = New System.Windows.Forms.Label()
        Me.Label_4_PointDate = New System.Windows.Forms.Label()
        Me.Label_3_PointSpeed = New System.Windows.Forms.Label()
        Me.TextBox1_PointName = New System.Windows.Forms.TextBox()
        Me.TextBox2_PointAngle = New System.Windows.Forms.TextBox()
        Me.TextBox3_PointSpeed = New System.Windows.Forms.TextBox()
        Me.dtDate = New System.Windows.Forms.DateTimePicker()
        Me.dtTime = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdAssignTo
        '
        Me.cmdAssignTo.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAssignTo.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAssignTo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAssignTo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAssignTo.Location = New System.Drawing.Point(22, 278)
        Me.cmdAssignTo.Name = "cmdAssignTo"
        Me.cmdAssignTo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAssignTo.Size = New System.Drawing.Size(117, 27)
        Me.cmdAssignTo.TabIndex = 2
        Me.cmdAssignTo.Text = "Assign to..."
        Me.cmdAssignTo.UseVisualStyleBackColor = False
        '
        'cmdMetaData
        '
        Me.cmdMetaData.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMetaData.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMetaData.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMetaData.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMetaData.Location = New System.Drawing.Point(169, 278)
        Me.cmdMetaData.Name = "cmdMetaData"
        Me.cmdMetaData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMetaData.Size = New System.Drawing.Size(117, 27)
        Me.cmdMetaData.TabIndex = 3
        Me.cmdMetaData.Text = "Metadata..."
        Me.cmdMetaData.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(292, 21)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(81, 27)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(292, 51)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(81, 27)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.AutoSize = True
        Me.GroupBox1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.cmbSubType)
        Me.GroupBox1.Controls.Add(Me.TextBox0_PointLabel)
        Me.GroupBox1.Controls.Add(Me.Label0_FirePointType)
        Me.GroupBox1.Controls.Add(Me.Label0_PointLabel)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(274, 78)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'cmbSubType
        '
        Me.cmbSubType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSubType.FormattingEnabled = True
        Me.cmbSubType.Location = New System.Drawing.Point(88, 15)
        Me.cmbSubType.Name = "cmbSubType"
        Me.cmbSubType.Size = New System.Drawing.Size(183, 22)
        Me.cmbSubType.TabIndex = 1
        '
        'TextBox0_PointLabel
        '
        Me.TextBox0_PointLabel.AcceptsReturn = True
        Me.TextBox0_PointLabel.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox0_PointLabel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox0_PointLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox0_PointLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox0_PointLabel.Location = New System.Drawing.Point(88, 42)
        Me.TextBox0_PointLabel.MaxLength = 0
        Me.TextBox0_PointLabel.Name = "TextBox0_PointLabel"
        Me.TextBox0_PointLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox0_PointLabel.Size = New System.Drawing.Size(183, 20)
        Me.TextBox0_PointLabel.TabIndex = 3
        '
        'Label0_FirePointType
        '
        Me.Label0_FirePointType.BackColor = System.Drawing.SystemColors.Control
        Me.Label0_FirePointType.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label0_FirePointType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label0_FirePointType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label0_FirePointType.Location = New System.Drawing.Point(8, 15)
        Me.Label0_FirePointType.Name = "Label0_FirePointType"
        Me.Label0_FirePointType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label0_FirePointType.Size = New System.Drawing.Size(80, 17)
        Me.Label0_FirePointType.TabIndex = 0
        Me.Label0_FirePointType.Text = "FirePoint Type:"
        '
        'Label0_PointLabel
        '
        Me.Label0_PointLabel.BackColor = System.Drawing.SystemColors.Control
        Me.Label0_PointLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label0_PointLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label0_PointLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label0_PointLabel.Location = New System.Drawing.Point(8, 41)
        Me.Label0_PointLabel.Name = "Label0_PointLabel"
        Me.Label0_PointLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label0_PointLabel.Size = New System.Drawing.Size(69, 17)
        Me.Label0_PointLabel.TabIndex = 2
        Me.Label0_PointLabel.Text = "Label:"
        '
        'Label_2_PointAngle
        '
        Me.Label_2_PointAngle.BackColor = System.Drawing.SystemColors.Control
        Me.Label_2_PointAngle.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_2_PointAngle.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_2_PointAngle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_2_PointAngle.Location = New System.Drawing.Point(6, 50)
        Me.Label_2_PointAngle.Name = "Label_2_PointAngle"
        Me.Label_2_PointAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_2_PointAngle.Size = New System.Drawing.Size(81, 17)
        Me.Label_2_PointAngle.TabIndex = 2
        Me.Label_2_PointAngle.Text = "Angle:"
        '
        'Label_1_PointName
        '
        Me.Label_1_PointName.BackColor = System.Drawing.SystemColors.Control
        Me.Label_1_PointName.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_1_PointName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_1_PointName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_1_PointName.Location = New System.Drawing.Point(6, 22)
        Me.Label_1_PointName.Name = "Label_1_PointName"
        Me.Label_1_PointName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_1_PointName.Size = New System.Drawing.Size(81, 17)
        Me.Label_1_PointName.TabIndex = 0
        Me.Label_1_PointName.Text = "Name:"
        '
        'Label_5_PointTime
        '
        Me.Label_5_PointTime.BackColor = System.Drawing.SystemColors.Control
        Me.Label_5_PointTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_5_PointTime.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_5_PointTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_5_PointTime.Location = New System.Drawing.Point(8, 138)
        Me.Label_5_PointTime.Name = "Label_5_PointTime"
        Me.Label_5_PointTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_5_PointTime.Size = New System.Drawing.Size(81, 17)
        Me.Label_5_PointTime.TabIndex = 8
        Me.Label_5_PointTime.Text = "Time:"
        '
        'Label_4_PointDate
        '
        Me.Label_4_PointDate.BackColor = System.Drawing.SystemColors.Control
        Me.Label_4_PointDate.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_4_PointDate.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_4_PointDate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_4_PointDate.Location = New System.Drawing.Point(8, 110)
        Me.Label_4_PointDate.Name = "Label_4_PointDate"
        Me.Label_4_PointDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_4_PointDate.Size = New System.Drawing.Size(81, 17)
        Me.Label_4_PointDate.TabIndex = 6
        Me.Label_4_PointDate.Text = "Date:"
        '
        'Label_3_PointSpeed
        '
        Me.Label_3_PointSpeed.BackColor = System.Drawing.SystemColors.Control
        Me.Label_3_PointSpeed.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_3_PointSpeed.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_3_PointSpeed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_3_PointSpeed.Location = New System.Drawing.Point(6, 79)
        Me.Label_3_PointSpeed.Name = "Label_3_PointSpeed"
        Me.Label_3_PointSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_3_PointSpeed.Size = New System.Drawing.Size(81, 17)
        Me.Label_3_PointSpeed.TabIndex = 4
        Me.Label_3_PointSpeed.Text = "Speed:"
        '
        'TextBox1_PointName
        '
        Me.TextBox1_PointName.AcceptsReturn = True
        Me.TextBox1_PointName.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox1_PointName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox1_PointName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1_PointName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox1_PointName.Location = New System.Drawing.Point(84, 19)
        Me.TextBox1_PointName.MaxLength = 0
        Me.TextBox1_PointName.Name = "TextBox1_PointName"
        Me.TextBox1_PointName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox1_PointName.Size = New System.Drawing.Size(183, 20)
        Me.TextBox1_PointName.TabIndex = 1
        '
        'TextBox2_PointAngle
        '
        Me.TextBox2_PointAngle.AcceptsReturn = True
        Me.TextBox2_PointAngle.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox2_PointAngle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox2_PointAngle.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox2_PointAngle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox2_PointAngle.Location = New System.Drawing.Point(86, 47)
        Me.TextBox2_PointAngle.MaxLength = 0
        Me.TextBox2_PointAngle.Name = "TextBox2_PointAngle"
        Me.TextBox2_PointAngle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox2_PointAngle.Size = New System.Drawing.Size(183, 20)
        Me.TextBox2_PointAngle.TabIndex = 3
        Me.TextBox2_PointAngle.Text = "0"
        '
        'TextBox3_PointSpeed
        '
        Me.TextBox3_PointSpeed.AcceptsReturn = True
        Me.TextBox3_PointSpeed.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox3_PointSpeed.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox3_PointSpeed.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox3_PointSpeed.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox3_PointSpeed.Location = New System.Drawing.Point(86, 76)
        Me.TextBox3_PointSpeed.MaxLength = 0
        Me.TextBox3_PointSpeed.Name = "TextBox3_PointSpeed"
        Me.TextBox3_PointSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox3_PointSpeed.Size = New System.Drawing.Size(183, 20)
        Me.TextBox3_PointSpeed.TabIndex = 5
        Me.TextBox3_PointSpeed.Text = "0"
        '
        'dtDate
        '
        Me.dtDate.CustomFormat = "yyyyMMdd"
        Me.dtDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtDate.Location = New System.Drawing.Point(86, 109)
        Me.dtDate.Name = "dtDate"
        Me.dtDate.Size = New System.Drawing.Size(182, 20)
        Me.dtDate.TabIndex = 7
        '
        'dtTime
        '
        Me.dtTime.CustomFormat = "HHmm"
        Me.dtTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtTime.Location = New System.Drawing.Point(86, 137)
        Me.dtTime.Name = "dtTime"
        Me.dtTime.ShowUpDown = True
        Me.dtTime.Size = New System.Drawing.Size(182, 20)
        Me.dtTime.TabIndex = 9
        '
        'GroupBox2
        '
        Me.GroupBox2.AutoSize = True
        Me.GroupBox2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox2.Controls.Add(Me.TextBox1_PointName)
        Me.GroupBox2.Controls.Add(Me.dtTime)
        Me.GroupBox2.Controls.Add(Me.Label_2_PointAngle)
        Me.GroupBox2.Controls.Add(Me.Label_1_PointName)
        Me.GroupBox2.Controls.Add(Me.dtDate)
        Me.GroupBox2.Controls.Add(Me.Label_5_PointTime)
        Me.GroupBox2.Controls.Add(Me.Label_4_PointDate)
        Me.GroupBox2.Controls.Add(Me.TextBox3_PointSpeed)
        Me.GroupBox2.Controls.Add(Me.Label_3_PointSpeed)
        Me.GroupBox2.Controls.Add(Me.TextBox2_PointAngle)
        Me.GroupBox2.Location = New System.Drawing.Point(13, 96)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(275, 176)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'frmFPAttributes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(389, 321)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdAssignTo)
        Me.Controls.Add(Me.cmdMetaData)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmFPAttributes"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Fire Point Attributes"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cmdAssignTo As System.Windows.Forms.Button
    Public WithEvents cmdMetaData As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbSubType As System.Windows.Forms.ComboBox
    Public WithEvents TextBox0_PointLabel As System.Windows.Forms.TextBox
    Public WithEvents Label0_FirePointType As System.Windows.Forms.Label
    Public WithEvents Label0_PointLabel As System.Windows.Forms.Label
    Public WithEvents Label_2_PointAngle As System.Windows.Forms.Label
    Public WithEvents Label_1_PointName As System.Windows.Forms.Label
    Public WithEvents Label_5_PointTime As System.Windows.Forms.Label
    Public WithEvents Label_4_PointDate As System.Windows.Forms.Label
    Public WithEvents Label_3_PointSpeed As System.Windows.Forms.Label
    Public WithEvents TextBox1_PointName As System.Windows.Forms.TextBox
    Public WithEvents TextBox2_PointAngle As System.Windows.Forms.TextBox
    Public WithEvents TextBox3_PointSpeed As System.Windows.Forms.TextBox
    Friend WithEvents dtDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
End Class
