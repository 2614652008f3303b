<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmAddFirePointTab
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Frame3 = New System.Windows.Forms.GroupBox
		Me.lstCoord = New System.Windows.Forms.ListBox
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.chkName = New System.Windows.Forms.CheckBox
		Me.chkLabel = New System.Windows.Forms.CheckBox
		Me.chkPntType = New System.Windows.Forms.CheckBox
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.radLst = New System.Windows.Forms.RadioButton
		Me.radSel = New System.Windows.Forms.RadioButton
		Me.radAll = New System.Windows.Forms.RadioButton
		Me.lstPntTypes = New System.Windows.Forms.ListBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Frame3.SuspendLayout()
		Me.Frame2.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add(Me.lstCoord)
		Me.Frame3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame3.Location = New System.Drawing.Point(348, 12)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(209, 177)
		Me.Frame3.TabIndex = 23
		Me.Frame3.TabStop = False
		Me.Frame3.Text = "Which Coordinate Types"
		Me.lstCoord.BackColor = System.Drawing.SystemColors.Window
		Me.lstCoord.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstCoord.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstCoord.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstCoord.ItemHeight = 14
		Me.lstCoord.Location = New System.Drawing.Point(8, 24)
		Me.lstCoord.Name = "lstCoord"
		Me.lstCoord.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstCoord.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstCoord.Size = New System.Drawing.Size(193, 130)
		Me.lstCoord.TabIndex = 19
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.chkName)
		Me.Frame2.Controls.Add(Me.chkLabel)
		Me.Frame2.Controls.Add(Me.chkPntType)
		Me.Frame2.Controls.Add(Me.Label9)
		Me.Frame2.Controls.Add(Me.Label6)
		Me.Frame2.Controls.Add(Me.Label5)
		Me.Frame2.Controls.Add(Me.Label4)
		Me.Frame2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(228, 12)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(113, 177)
		Me.Frame2.TabIndex = 22
		Me.Frame2.TabStop = False
		Me.Frame2.Text = "Which Table Fields"
		Me.chkName.BackColor = System.Drawing.SystemColors.Control
		Me.chkName.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkName.Location = New System.Drawing.Point(5, 128)
		Me.chkName.Name = "chkName"
		Me.chkName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkName.Size = New System.Drawing.Size(17, 17)
		Me.chkName.TabIndex = 12
		Me.chkName.Text = "Check3"
		Me.chkName.UseVisualStyleBackColor = False
		Me.chkLabel.BackColor = System.Drawing.SystemColors.Control
		Me.chkLabel.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkLabel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkLabel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkLabel.Location = New System.Drawing.Point(5, 104)
		Me.chkLabel.Name = "chkLabel"
		Me.chkLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkLabel.Size = New System.Drawing.Size(17, 17)
		Me.chkLabel.TabIndex = 10
		Me.chkLabel.Text = "Check2"
		Me.chkLabel.UseVisualStyleBackColor = False
		Me.chkPntType.BackColor = System.Drawing.SystemColors.Control
		Me.chkPntType.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkPntType.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkPntType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkPntType.Location = New System.Drawing.Point(8, 16)
		Me.chkPntType.Name = "chkPntType"
		Me.chkPntType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkPntType.Size = New System.Drawing.Size(17, 17)
		Me.chkPntType.TabIndex = 8
		Me.chkPntType.Text = "Check1"
		Me.chkPntType.UseVisualStyleBackColor = False
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label9.Location = New System.Drawing.Point(5, 64)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(102, 42)
		Me.Label9.TabIndex = 14
		Me.Label9.Text = "Must select at least one identifier:"
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(29, 130)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(41, 17)
		Me.Label6.TabIndex = 13
		Me.Label6.Text = "Name"
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(29, 106)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(33, 17)
		Me.Label5.TabIndex = 11
		Me.Label5.Text = "Label"
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(32, 18)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(73, 39)
		Me.Label4.TabIndex = 9
		Me.Label4.Text = "Firepoint Type"
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(292, 196)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(81, 25)
		Me.cmdCancel.TabIndex = 20
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(204, 196)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(81, 25)
		Me.cmdOK.TabIndex = 19
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.radLst)
		Me.Frame1.Controls.Add(Me.radSel)
		Me.Frame1.Controls.Add(Me.radAll)
		Me.Frame1.Controls.Add(Me.lstPntTypes)
		Me.Frame1.Controls.Add(Me.Label3)
		Me.Frame1.Controls.Add(Me.Label2)
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(12, 12)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(209, 177)
		Me.Frame1.TabIndex = 21
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Which Firepoints"
		Me.radLst.BackColor = System.Drawing.SystemColors.Control
		Me.radLst.Cursor = System.Windows.Forms.Cursors.Default
		Me.radLst.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.radLst.ForeColor = System.Drawing.SystemColors.ControlText
		Me.radLst.Location = New System.Drawing.Point(8, 64)
		Me.radLst.Name = "radLst"
		Me.radLst.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.radLst.Size = New System.Drawing.Size(17, 17)
		Me.radLst.TabIndex = 17
		Me.radLst.TabStop = True
		Me.radLst.Text = "Option3"
		Me.radLst.UseVisualStyleBackColor = False
		Me.radSel.BackColor = System.Drawing.SystemColors.Control
		Me.radSel.Cursor = System.Windows.Forms.Cursors.Default
		Me.radSel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.radSel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.radSel.Location = New System.Drawing.Point(8, 40)
		Me.radSel.Name = "radSel"
		Me.radSel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.radSel.Size = New System.Drawing.Size(17, 17)
		Me.radSel.TabIndex = 16
		Me.radSel.TabStop = True
		Me.radSel.Text = "Option2"
		Me.radSel.UseVisualStyleBackColor = False
		Me.radAll.BackColor = System.Drawing.SystemColors.Control
		Me.radAll.Cursor = System.Windows.Forms.Cursors.Default
		Me.radAll.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.radAll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.radAll.Location = New System.Drawing.Point(8, 16)
		Me.radAll.Name = "radAll"
		Me.radAll.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.radAll.Size = New System.Drawing.Size(17, 17)
		Me.radAll.TabIndex = 15
		Me.radAll.TabStop = True
		Me.radAll.Text = "Option1"
		Me.radAll.UseVisualStyleBackColor = False
		Me.lstPntTypes.BackColor = System.Drawing.SystemColors.Window
		Me.lstPntTypes.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstPntTypes.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstPntTypes.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstPntTypes.ItemHeight = 14
		Me.lstPntTypes.Location = New System.Drawing.Point(8, 88)
		Me.lstPntTypes.Name = "lstPntTypes"
		Me.lstPntTypes.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstPntTypes.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.lstPntTypes.Size = New System.Drawing.Size(193, 74)
		Me.lstPntTypes.TabIndex = 3
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(32, 42)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(161, 17)
		Me.Label3.TabIndex = 6
		Me.Label3.Text = "Selected Firepoints"
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(32, 18)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(153, 17)
		Me.Label2.TabIndex = 5
		Me.Label2.Text = "All Firepoints"
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(32, 66)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(161, 17)
		Me.Label1.TabIndex = 4
		Me.Label1.Text = "Only these Firepoint Types:"
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.ClientSize = New System.Drawing.Size(567, 226)
		Me.ControlBox = False
		Me.Controls.Add(Me.Frame3)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.Frame1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Name = "frmAddFirePointTab"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Add Firepoint Table"
		Me.Frame3.ResumeLayout(False)
		Me.Frame2.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents lstCoord As System.Windows.Forms.ListBox
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents chkName As System.Windows.Forms.CheckBox
	Public WithEvents chkLabel As System.Windows.Forms.CheckBox
	Public WithEvents chkPntType As System.Windows.Forms.CheckBox
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents radLst As System.Windows.Forms.RadioButton
	Public WithEvents radSel As System.Windows.Forms.RadioButton
	Public WithEvents radAll As System.Windows.Forms.RadioButton
	Public WithEvents lstPntTypes As System.Windows.Forms.ListBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
#End Region 
End Class
