<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLatLong_MoveFPLL
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents txtlat As System.Windows.Forms.TextBox
	Public WithEvents txtLong As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents optNAD27 As System.Windows.Forms.RadioButton
	Public WithEvents optWGS84 As System.Windows.Forms.RadioButton
	Public WithEvents fraCoordFormat As System.Windows.Forms.GroupBox
	Public WithEvents optCF_DMS As System.Windows.Forms.RadioButton
	Public WithEvents optCF_DDM As System.Windows.Forms.RadioButton
	Public WithEvents optCF_DD As System.Windows.Forms.RadioButton
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents Label3 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.txtlat = New System.Windows.Forms.TextBox()
        Me.txtLong = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.optNAD27 = New System.Windows.Forms.RadioButton()
        Me.optWGS84 = New System.Windows.Forms.RadioButton()
        Me.fraCoordFormat = New System.Windows.Forms.GroupBox()
        Me.optCF_DMS = New System.Windows.Forms.RadioButton()
        Me.optCF_DDM = New System.Windows.Forms.RadioButton()
        Me.optCF_DD = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.fraCoordFormat.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.txtlat)
        Me.Frame2.Controls.Add(Me.txtLong)
        Me.Frame2.Controls.Add(Me.Label1)
        Me.Frame2.Controls.Add(Me.Label2)
        Me.Frame2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(8, 73)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(265, 64)
        Me.Frame2.TabIndex = 1
        Me.Frame2.TabStop = False
        '
        'txtlat
        '
        Me.txtlat.AcceptsReturn = True
        Me.txtlat.BackColor = System.Drawing.SystemColors.Window
        Me.txtlat.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtlat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtlat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtlat.Location = New System.Drawing.Point(82, 13)
        Me.txtlat.MaxLength = 0
        Me.txtlat.Name = "txtlat"
        Me.txtlat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtlat.Size = New System.Drawing.Size(179, 20)
        Me.txtlat.TabIndex = 1
        '
        'txtLong
        '
        Me.txtLong.AcceptsReturn = True
        Me.txtLong.BackColor = System.Drawing.SystemColors.Window
        Me.txtLong.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLong.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLong.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLong.Location = New System.Drawing.Point(82, 37)
        Me.txtLong.MaxLength = 0
        Me.txtLong.Name = "txtLong"
        Me.txtLong.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLong.Size = New System.Drawing.Size(179, 20)
        Me.txtLong.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(9, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(66, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Latitude:*"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(9, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(69, 17)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Longitude:*"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.optNAD27)
        Me.Frame1.Controls.Add(Me.optWGS84)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 256)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(265, 41)
        Me.Frame1.TabIndex = 3
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Datum"
        '
        'optNAD27
        '
        Me.optNAD27.BackColor = System.Drawing.SystemColors.Control
        Me.optNAD27.Cursor = System.Windows.Forms.Cursors.Default
        Me.optNAD27.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNAD27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optNAD27.Location = New System.Drawing.Point(175, 15)
        Me.optNAD27.Name = "optNAD27"
        Me.optNAD27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optNAD27.Size = New System.Drawing.Size(81, 18)
        Me.optNAD27.TabIndex = 1
        Me.optNAD27.TabStop = True
        Me.optNAD27.Text = "NAD27"
        Me.optNAD27.UseVisualStyleBackColor = False
        '
        'optWGS84
        '
        Me.optWGS84.BackColor = System.Drawing.SystemColors.Control
        Me.optWGS84.Checked = True
        Me.optWGS84.Cursor = System.Windows.Forms.Cursors.Default
        Me.optWGS84.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optWGS84.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optWGS84.Location = New System.Drawing.Point(46, 12)
        Me.optWGS84.Name = "optWGS84"
        Me.optWGS84.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optWGS84.Size = New System.Drawing.Size(123, 24)
        Me.optWGS84.TabIndex = 0
        Me.optWGS84.TabStop = True
        Me.optWGS84.Text = "WGS84 / NAD83"
        Me.optWGS84.UseVisualStyleBackColor = False
        '
        'fraCoordFormat
        '
        Me.fraCoordFormat.BackColor = System.Drawing.SystemColors.Control
        Me.fraCoordFormat.Controls.Add(Me.optCF_DMS)
        Me.fraCoordFormat.Controls.Add(Me.optCF_DDM)
        Me.fraCoordFormat.Controls.Add(Me.optCF_DD)
        Me.fraCoordFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCoordFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCoordFormat.Location = New System.Drawing.Point(8, 143)
        Me.fraCoordFormat.Name = "fraCoordFormat"
        Me.fraCoordFormat.Padding = New System.Windows.Forms.Padding(0)
        Me.fraCoordFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCoordFormat.Size = New System.Drawing.Size(265, 107)
        Me.fraCoordFormat.TabIndex = 2
        Me.fraCoordFormat.TabStop = False
        Me.fraCoordFormat.Text = "Coordinate Format"
        '
        'optCF_DMS
        '
        Me.optCF_DMS.BackColor = System.Drawing.SystemColors.Control
        Me.optCF_DMS.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCF_DMS.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCF_DMS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCF_DMS.Location = New System.Drawing.Point(10, 64)
        Me.optCF_DMS.Name = "optCF_DMS"
        Me.optCF_DMS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCF_DMS.Size = New System.Drawing.Size(246, 34)
        Me.optCF_DMS.TabIndex = 2
        Me.optCF_DMS.Text = "Degrees Minutes Seconds:+/- DD MM SS.S"
        Me.optCF_DMS.UseVisualStyleBackColor = False
        '
        'optCF_DDM
        '
        Me.optCF_DDM.BackColor = System.Drawing.SystemColors.Control
        Me.optCF_DDM.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCF_DDM.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCF_DDM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCF_DDM.Location = New System.Drawing.Point(10, 41)
        Me.optCF_DDM.Name = "optCF_DDM"
        Me.optCF_DDM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCF_DDM.Size = New System.Drawing.Size(242, 30)
        Me.optCF_DDM.TabIndex = 1
        Me.optCF_DDM.Text = "Degrees Decimal Minutes: +/-DD MM.MM"
        Me.optCF_DDM.UseVisualStyleBackColor = False
        '
        'optCF_DD
        '
        Me.optCF_DD.BackColor = System.Drawing.SystemColors.Control
        Me.optCF_DD.Checked = True
        Me.optCF_DD.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCF_DD.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCF_DD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCF_DD.Location = New System.Drawing.Point(10, 19)
        Me.optCF_DD.Name = "optCF_DD"
        Me.optCF_DD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCF_DD.Size = New System.Drawing.Size(204, 26)
        Me.optCF_DD.TabIndex = 0
        Me.optCF_DD.TabStop = True
        Me.optCF_DD.Text = "Decimal Degrees: +/-DD.DDDDD"
        Me.optCF_DD.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(282, 82)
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
        Me.cmdCancel.Location = New System.Drawing.Point(282, 113)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(81, 27)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(12, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(306, 43)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Enter the latitude and longitude; select the format in which you entered the coor" &
    "dinates; then select the datum your coordinates are based on."
        '
        'frmLatLong_MoveFPLL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(380, 322)
        Me.ControlBox = False
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.fraCoordFormat)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmLatLong_MoveFPLL"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Latitude & Longitude Input"
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.fraCoordFormat.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
