<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFirePerimeterType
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
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.lblPolySize = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtFireUnit_Id = New System.Windows.Forms.TextBox
        Me.txtFireNumber = New System.Windows.Forms.TextBox
        Me.txtFireName = New System.Windows.Forms.TextBox
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.btnAssignToUnits = New System.Windows.Forms.Button
        Me.cmdMetadata = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.cmbBurnClass = New System.Windows.Forms.ComboBox
        Me.cmbBurnCode = New System.Windows.Forms.ComboBox
        Me.cmbFireClass = New System.Windows.Forms.ComboBox
        Me.txtUnitID = New System.Windows.Forms.TextBox
        Me.txtLabel = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.lblPolySize)
        Me.Frame3.Controls.Add(Me.Label9)
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(332, 77)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(103, 120)
        Me.Frame3.TabIndex = 8
        Me.Frame3.TabStop = False
        '
        'lblPolySize
        '
        Me.lblPolySize.BackColor = System.Drawing.SystemColors.Control
        Me.lblPolySize.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPolySize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPolySize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPolySize.Location = New System.Drawing.Point(8, 28)
        Me.lblPolySize.Name = "lblPolySize"
        Me.lblPolySize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPolySize.Size = New System.Drawing.Size(82, 80)
        Me.lblPolySize.TabIndex = 24
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(8, 11)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(82, 17)
        Me.Label9.TabIndex = 23
        Me.Label9.Text = "Polygon Size:"
        '
        'txtFireUnit_Id
        '
        Me.txtFireUnit_Id.AcceptsReturn = True
        Me.txtFireUnit_Id.BackColor = System.Drawing.SystemColors.Window
        Me.txtFireUnit_Id.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFireUnit_Id.Enabled = False
        Me.txtFireUnit_Id.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFireUnit_Id.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFireUnit_Id.Location = New System.Drawing.Point(97, 45)
        Me.txtFireUnit_Id.MaxLength = 0
        Me.txtFireUnit_Id.Name = "txtFireUnit_Id"
        Me.txtFireUnit_Id.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFireUnit_Id.Size = New System.Drawing.Size(57, 20)
        Me.txtFireUnit_Id.TabIndex = 3
        '
        'txtFireNumber
        '
        Me.txtFireNumber.AcceptsReturn = True
        Me.txtFireNumber.BackColor = System.Drawing.SystemColors.Window
        Me.txtFireNumber.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFireNumber.Enabled = False
        Me.txtFireNumber.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFireNumber.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFireNumber.Location = New System.Drawing.Point(231, 45)
        Me.txtFireNumber.MaxLength = 0
        Me.txtFireNumber.Name = "txtFireNumber"
        Me.txtFireNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFireNumber.Size = New System.Drawing.Size(79, 20)
        Me.txtFireNumber.TabIndex = 5
        Me.txtFireNumber.TabStop = False
        '
        'txtFireName
        '
        Me.txtFireName.AcceptsReturn = True
        Me.txtFireName.BackColor = System.Drawing.SystemColors.Window
        Me.txtFireName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFireName.Enabled = False
        Me.txtFireName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFireName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFireName.Location = New System.Drawing.Point(96, 18)
        Me.txtFireName.MaxLength = 0
        Me.txtFireName.Name = "txtFireName"
        Me.txtFireName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFireName.Size = New System.Drawing.Size(214, 20)
        Me.txtFireName.TabIndex = 1
        Me.txtFireName.TabStop = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.btnAssignToUnits)
        Me.Frame2.Controls.Add(Me.cmdMetadata)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(15, 249)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(302, 48)
        Me.Frame2.TabIndex = 7
        Me.Frame2.TabStop = False
        '
        'btnAssignToUnits
        '
        Me.btnAssignToUnits.BackColor = System.Drawing.SystemColors.Control
        Me.btnAssignToUnits.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnAssignToUnits.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAssignToUnits.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnAssignToUnits.Location = New System.Drawing.Point(19, 15)
        Me.btnAssignToUnits.Name = "btnAssignToUnits"
        Me.btnAssignToUnits.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnAssignToUnits.Size = New System.Drawing.Size(129, 25)
        Me.btnAssignToUnits.TabIndex = 4
        Me.btnAssignToUnits.Text = "Assign to..."
        Me.btnAssignToUnits.UseVisualStyleBackColor = False
        '
        'cmdMetadata
        '
        Me.cmdMetadata.BackColor = System.Drawing.SystemColors.Control
        Me.cmdMetadata.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdMetadata.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMetadata.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdMetadata.Location = New System.Drawing.Point(159, 15)
        Me.cmdMetadata.Name = "cmdMetadata"
        Me.cmdMetadata.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdMetadata.Size = New System.Drawing.Size(129, 25)
        Me.cmdMetadata.TabIndex = 5
        Me.cmdMetadata.Text = "Metadata..."
        Me.cmdMetadata.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.cmbBurnClass)
        Me.Frame1.Controls.Add(Me.cmbBurnCode)
        Me.Frame1.Controls.Add(Me.cmbFireClass)
        Me.Frame1.Controls.Add(Me.txtUnitID)
        Me.Frame1.Controls.Add(Me.txtLabel)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(15, 77)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(302, 165)
        Me.Frame1.TabIndex = 6
        Me.Frame1.TabStop = False
        '
        'cmbBurnClass
        '
        Me.cmbBurnClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBurnClass.FormattingEnabled = True
        Me.cmbBurnClass.Location = New System.Drawing.Point(87, 135)
        Me.cmbBurnClass.Name = "cmbBurnClass"
        Me.cmbBurnClass.Size = New System.Drawing.Size(200, 22)
        Me.cmbBurnClass.TabIndex = 9
        '
        'cmbBurnCode
        '
        Me.cmbBurnCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBurnCode.FormattingEnabled = True
        Me.cmbBurnCode.Location = New System.Drawing.Point(87, 105)
        Me.cmbBurnCode.Name = "cmbBurnCode"
        Me.cmbBurnCode.Size = New System.Drawing.Size(200, 22)
        Me.cmbBurnCode.TabIndex = 7
        '
        'cmbFireClass
        '
        Me.cmbFireClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFireClass.FormattingEnabled = True
        Me.cmbFireClass.Location = New System.Drawing.Point(87, 74)
        Me.cmbFireClass.Name = "cmbFireClass"
        Me.cmbFireClass.Size = New System.Drawing.Size(200, 22)
        Me.cmbFireClass.TabIndex = 5
        '
        'txtUnitID
        '
        Me.txtUnitID.AcceptsReturn = True
        Me.txtUnitID.BackColor = System.Drawing.SystemColors.Window
        Me.txtUnitID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUnitID.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUnitID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUnitID.Location = New System.Drawing.Point(87, 45)
        Me.txtUnitID.MaxLength = 20
        Me.txtUnitID.Name = "txtUnitID"
        Me.txtUnitID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUnitID.Size = New System.Drawing.Size(200, 20)
        Me.txtUnitID.TabIndex = 3
        '
        'txtLabel
        '
        Me.txtLabel.AcceptsReturn = True
        Me.txtLabel.BackColor = System.Drawing.SystemColors.Window
        Me.txtLabel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLabel.Location = New System.Drawing.Point(87, 14)
        Me.txtLabel.MaxLength = 50
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLabel.Size = New System.Drawing.Size(200, 20)
        Me.txtLabel.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(22, 75)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(59, 19)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Fire Class:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(8, 137)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(73, 17)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Burn Class:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(13, 106)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(68, 19)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Burn Code:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(22, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(59, 18)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Unit ID:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(22, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(59, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(354, 270)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(81, 27)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOk
        '
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(354, 238)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOk.Size = New System.Drawing.Size(81, 27)
        Me.cmdOk.TabIndex = 9
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(45, 46)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(46, 19)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Unit Id:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(160, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(68, 20)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Fire Number:"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(17, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(73, 22)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Fire Name:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmFirePerimeterType
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(458, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.txtFireUnit_Id)
        Me.Controls.Add(Me.txtFireNumber)
        Me.Controls.Add(Me.txtFireName)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmFirePerimeterType"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Fire Perimeter Attributes"
        Me.Frame3.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents lblPolySize As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents txtFireUnit_Id As System.Windows.Forms.TextBox
    Public WithEvents txtFireNumber As System.Windows.Forms.TextBox
    Public WithEvents txtFireName As System.Windows.Forms.TextBox
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents btnAssignToUnits As System.Windows.Forms.Button
    Public WithEvents cmdMetadata As System.Windows.Forms.Button
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents txtUnitID As System.Windows.Forms.TextBox
    Public WithEvents txtLabel As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbBurnClass As System.Windows.Forms.ComboBox
    Friend WithEvents cmbBurnCode As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFireClass As System.Windows.Forms.ComboBox

End Class
