<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmChangeFirelines
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents chkUnits As System.Windows.Forms.CheckBox
	Public WithEvents chkWidth As System.Windows.Forms.CheckBox
	Public WithEvents chkLabel As System.Windows.Forms.CheckBox
	Public WithEvents chkType As System.Windows.Forms.CheckBox
	Public WithEvents txtWidth As System.Windows.Forms.TextBox
	Public WithEvents txtLabel As System.Windows.Forms.TextBox
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.cmbWidthUnits = New System.Windows.Forms.ComboBox
        Me.cmbType = New System.Windows.Forms.ComboBox
        Me.chkUnits = New System.Windows.Forms.CheckBox
        Me.chkWidth = New System.Windows.Forms.CheckBox
        Me.chkLabel = New System.Windows.Forms.CheckBox
        Me.chkType = New System.Windows.Forms.CheckBox
        Me.txtWidth = New System.Windows.Forms.TextBox
        Me.txtLabel = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.cmbWidthUnits)
        Me.Frame2.Controls.Add(Me.cmbType)
        Me.Frame2.Controls.Add(Me.chkUnits)
        Me.Frame2.Controls.Add(Me.chkWidth)
        Me.Frame2.Controls.Add(Me.chkLabel)
        Me.Frame2.Controls.Add(Me.chkType)
        Me.Frame2.Controls.Add(Me.txtWidth)
        Me.Frame2.Controls.Add(Me.txtLabel)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(11, 122)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(328, 153)
        Me.Frame2.TabIndex = 2
        Me.Frame2.TabStop = False
        '
        'cmbWidthUnits
        '
        Me.cmbWidthUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWidthUnits.FormattingEnabled = True
        Me.cmbWidthUnits.Location = New System.Drawing.Point(122, 112)
        Me.cmbWidthUnits.Name = "cmbWidthUnits"
        Me.cmbWidthUnits.Size = New System.Drawing.Size(183, 22)
        Me.cmbWidthUnits.TabIndex = 7
        '
        'cmbType
        '
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Location = New System.Drawing.Point(122, 28)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(182, 22)
        Me.cmbType.TabIndex = 1
        '
        'chkUnits
        '
        Me.chkUnits.BackColor = System.Drawing.SystemColors.Control
        Me.chkUnits.Checked = True
        Me.chkUnits.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUnits.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUnits.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUnits.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUnits.Location = New System.Drawing.Point(11, 109)
        Me.chkUnits.Name = "chkUnits"
        Me.chkUnits.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUnits.Size = New System.Drawing.Size(105, 25)
        Me.chkUnits.TabIndex = 6
        Me.chkUnits.Text = "Width Units:"
        Me.chkUnits.UseVisualStyleBackColor = False
        '
        'chkWidth
        '
        Me.chkWidth.BackColor = System.Drawing.SystemColors.Control
        Me.chkWidth.Checked = True
        Me.chkWidth.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkWidth.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkWidth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWidth.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkWidth.Location = New System.Drawing.Point(11, 81)
        Me.chkWidth.Name = "chkWidth"
        Me.chkWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkWidth.Size = New System.Drawing.Size(105, 25)
        Me.chkWidth.TabIndex = 4
        Me.chkWidth.Text = "Width:"
        Me.chkWidth.UseVisualStyleBackColor = False
        '
        'chkLabel
        '
        Me.chkLabel.BackColor = System.Drawing.SystemColors.Control
        Me.chkLabel.Checked = True
        Me.chkLabel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkLabel.Location = New System.Drawing.Point(11, 54)
        Me.chkLabel.Name = "chkLabel"
        Me.chkLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkLabel.Size = New System.Drawing.Size(105, 25)
        Me.chkLabel.TabIndex = 2
        Me.chkLabel.Text = "Label:"
        Me.chkLabel.UseVisualStyleBackColor = False
        '
        'chkType
        '
        Me.chkType.BackColor = System.Drawing.SystemColors.Control
        Me.chkType.Checked = True
        Me.chkType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkType.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkType.Location = New System.Drawing.Point(11, 26)
        Me.chkType.Name = "chkType"
        Me.chkType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkType.Size = New System.Drawing.Size(105, 25)
        Me.chkType.TabIndex = 0
        Me.chkType.Text = "Fireline  Type:"
        Me.chkType.UseVisualStyleBackColor = False
        '
        'txtWidth
        '
        Me.txtWidth.AcceptsReturn = True
        Me.txtWidth.BackColor = System.Drawing.SystemColors.Window
        Me.txtWidth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWidth.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWidth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWidth.Location = New System.Drawing.Point(122, 86)
        Me.txtWidth.MaxLength = 0
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtWidth.Size = New System.Drawing.Size(183, 20)
        Me.txtWidth.TabIndex = 5
        '
        'txtLabel
        '
        Me.txtLabel.AcceptsReturn = True
        Me.txtLabel.BackColor = System.Drawing.SystemColors.Window
        Me.txtLabel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLabel.Location = New System.Drawing.Point(122, 59)
        Me.txtLabel.MaxLength = 0
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLabel.Size = New System.Drawing.Size(183, 20)
        Me.txtLabel.TabIndex = 3
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(355, 122)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(81, 27)
        Me.cmdOK.TabIndex = 0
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
        Me.cmdCancel.Location = New System.Drawing.Point(355, 155)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(81, 27)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(8, 65)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(389, 54)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "If you want to retain the existing values for one or more fields, uncheck the box " & _
            "next to the field name.  The values in the unchecked fields will not be changed." & _
            ""
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(392, 44)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "This command lets you set the FireLine type and other attributes of the currently" & _
            " selected FIMT FireLine features.  The values you enter here will be applied to " & _
            "all of the selected FireLines."
        '
        'frmChangeFirelines
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(458, 309)
        Me.ControlBox = False
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Location = New System.Drawing.Point(445, 389)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChangeFirelines"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Change Firelines"
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbWidthUnits As System.Windows.Forms.ComboBox
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
#End Region
End Class
