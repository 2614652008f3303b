<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFIMTInfo
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		AddHandler cmdBrowse.Click, AddressOf cmdBrowse_Click
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents txtMagDec As System.Windows.Forms.TextBox
	Public WithEvents cbxDeclinationSites As System.Windows.Forms.ComboBox
	Public WithEvents cmdGoToMagDecWebSite As System.Windows.Forms.Button
	Public WithEvents txtComments As System.Windows.Forms.TextBox
	Public WithEvents txtEmail As System.Windows.Forms.TextBox
	Public WithEvents txtPhone As System.Windows.Forms.TextBox
	Public WithEvents txtContact As System.Windows.Forms.TextBox
	Public WithEvents txtAgency As System.Windows.Forms.TextBox
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents fraInfo As System.Windows.Forms.GroupBox
	Public WithEvents txtIncUnitId As System.Windows.Forms.TextBox
	Public WithEvents txtIncName As System.Windows.Forms.TextBox
	Public WithEvents txtIncNumber As System.Windows.Forms.TextBox
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents fraProjection As System.Windows.Forms.GroupBox
	Public WithEvents cbxCoordFormat As System.Windows.Forms.ComboBox
	Public WithEvents cmdProjection As System.Windows.Forms.Button
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents lblProjection As System.Windows.Forms.Label
	Public WithEvents fraGDB As System.Windows.Forms.GroupBox
	Public WithEvents radFile As System.Windows.Forms.RadioButton
	Public WithEvents radAccess As System.Windows.Forms.RadioButton
	Public WithEvents cmdBrowse As System.Windows.Forms.Button
	Public WithEvents txtIncGDB As System.Windows.Forms.TextBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.txtMagDec = New System.Windows.Forms.TextBox()
		Me.cbxDeclinationSites = New System.Windows.Forms.ComboBox()
		Me.cmdGoToMagDecWebSite = New System.Windows.Forms.Button()
		Me.txtComments = New System.Windows.Forms.TextBox()
		Me.txtEmail = New System.Windows.Forms.TextBox()
		Me.txtPhone = New System.Windows.Forms.TextBox()
		Me.txtContact = New System.Windows.Forms.TextBox()
		Me.txtAgency = New System.Windows.Forms.TextBox()
		Me.Label14 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Label13 = New System.Windows.Forms.Label()
		Me.Label12 = New System.Windows.Forms.Label()
		Me.Label11 = New System.Windows.Forms.Label()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.fraInfo = New System.Windows.Forms.GroupBox()
		Me.txtIncUnitId = New System.Windows.Forms.TextBox()
		Me.txtIncName = New System.Windows.Forms.TextBox()
		Me.txtIncNumber = New System.Windows.Forms.TextBox()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdOK = New System.Windows.Forms.Button()
		Me.fraProjection = New System.Windows.Forms.GroupBox()
		Me.cbxCoordFormat = New System.Windows.Forms.ComboBox()
		Me.cmdProjection = New System.Windows.Forms.Button()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.lblProjection = New System.Windows.Forms.Label()
		Me.fraGDB = New System.Windows.Forms.GroupBox()
		Me.radFile = New System.Windows.Forms.RadioButton()
		Me.radAccess = New System.Windows.Forms.RadioButton()
		Me.cmdBrowse = New System.Windows.Forms.Button()
		Me.txtIncGDB = New System.Windows.Forms.TextBox()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Frame1.SuspendLayout()
		Me.fraInfo.SuspendLayout()
		Me.fraProjection.SuspendLayout()
		Me.fraGDB.SuspendLayout()
		Me.SuspendLayout()
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.txtMagDec)
		Me.Frame1.Controls.Add(Me.cbxDeclinationSites)
		Me.Frame1.Controls.Add(Me.cmdGoToMagDecWebSite)
		Me.Frame1.Controls.Add(Me.txtComments)
		Me.Frame1.Controls.Add(Me.txtEmail)
		Me.Frame1.Controls.Add(Me.txtPhone)
		Me.Frame1.Controls.Add(Me.txtContact)
		Me.Frame1.Controls.Add(Me.txtAgency)
		Me.Frame1.Controls.Add(Me.Label14)
		Me.Frame1.Controls.Add(Me.Label2)
		Me.Frame1.Controls.Add(Me.Label7)
		Me.Frame1.Controls.Add(Me.Label13)
		Me.Frame1.Controls.Add(Me.Label12)
		Me.Frame1.Controls.Add(Me.Label11)
		Me.Frame1.Controls.Add(Me.Label10)
		Me.Frame1.Controls.Add(Me.Label9)
		Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(12, 133)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(474, 241)
		Me.Frame1.TabIndex = 1
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Metadata (Optional/Suggested)"
		'
		'txtMagDec
		'
		Me.txtMagDec.AcceptsReturn = True
		Me.txtMagDec.BackColor = System.Drawing.SystemColors.Window
		Me.txtMagDec.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMagDec.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtMagDec.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMagDec.Location = New System.Drawing.Point(230, 168)
		Me.txtMagDec.MaxLength = 20
		Me.txtMagDec.Name = "txtMagDec"
		Me.txtMagDec.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtMagDec.Size = New System.Drawing.Size(143, 20)
		Me.txtMagDec.TabIndex = 11
		'
		'cbxDeclinationSites
		'
		Me.cbxDeclinationSites.BackColor = System.Drawing.SystemColors.Window
		Me.cbxDeclinationSites.Cursor = System.Windows.Forms.Cursors.Default
		Me.cbxDeclinationSites.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbxDeclinationSites.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cbxDeclinationSites.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cbxDeclinationSites.Location = New System.Drawing.Point(304, 197)
		Me.cbxDeclinationSites.Name = "cbxDeclinationSites"
		Me.cbxDeclinationSites.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cbxDeclinationSites.Size = New System.Drawing.Size(116, 22)
		Me.cbxDeclinationSites.TabIndex = 13
		'
		'cmdGoToMagDecWebSite
		'
		Me.cmdGoToMagDecWebSite.BackColor = System.Drawing.SystemColors.Control
		Me.cmdGoToMagDecWebSite.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdGoToMagDecWebSite.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdGoToMagDecWebSite.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdGoToMagDecWebSite.Location = New System.Drawing.Point(427, 195)
		Me.cmdGoToMagDecWebSite.Name = "cmdGoToMagDecWebSite"
		Me.cmdGoToMagDecWebSite.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdGoToMagDecWebSite.Size = New System.Drawing.Size(38, 24)
		Me.cmdGoToMagDecWebSite.TabIndex = 14
		Me.cmdGoToMagDecWebSite.Text = "Go..."
		Me.cmdGoToMagDecWebSite.UseVisualStyleBackColor = False
		'
		'txtComments
		'
		Me.txtComments.AcceptsReturn = True
		Me.txtComments.BackColor = System.Drawing.SystemColors.Window
		Me.txtComments.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtComments.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtComments.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtComments.Location = New System.Drawing.Point(164, 120)
		Me.txtComments.MaxLength = 255
		Me.txtComments.Multiline = True
		Me.txtComments.Name = "txtComments"
		Me.txtComments.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txtComments.Size = New System.Drawing.Size(304, 43)
		Me.txtComments.TabIndex = 9
		'
		'txtEmail
		'
		Me.txtEmail.AcceptsReturn = True
		Me.txtEmail.BackColor = System.Drawing.SystemColors.Window
		Me.txtEmail.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtEmail.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtEmail.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtEmail.Location = New System.Drawing.Point(164, 96)
		Me.txtEmail.MaxLength = 35
		Me.txtEmail.Name = "txtEmail"
		Me.txtEmail.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtEmail.Size = New System.Drawing.Size(304, 20)
		Me.txtEmail.TabIndex = 7
		'
		'txtPhone
		'
		Me.txtPhone.AcceptsReturn = True
		Me.txtPhone.BackColor = System.Drawing.SystemColors.Window
		Me.txtPhone.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtPhone.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtPhone.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPhone.Location = New System.Drawing.Point(164, 72)
		Me.txtPhone.MaxLength = 17
		Me.txtPhone.Name = "txtPhone"
		Me.txtPhone.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtPhone.Size = New System.Drawing.Size(167, 20)
		Me.txtPhone.TabIndex = 5
		'
		'txtContact
		'
		Me.txtContact.AcceptsReturn = True
		Me.txtContact.BackColor = System.Drawing.SystemColors.Window
		Me.txtContact.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtContact.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtContact.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtContact.Location = New System.Drawing.Point(164, 48)
		Me.txtContact.MaxLength = 40
		Me.txtContact.Name = "txtContact"
		Me.txtContact.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtContact.Size = New System.Drawing.Size(304, 20)
		Me.txtContact.TabIndex = 3
		'
		'txtAgency
		'
		Me.txtAgency.AcceptsReturn = True
		Me.txtAgency.BackColor = System.Drawing.SystemColors.Window
		Me.txtAgency.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtAgency.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtAgency.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtAgency.Location = New System.Drawing.Point(164, 24)
		Me.txtAgency.MaxLength = 50
		Me.txtAgency.Name = "txtAgency"
		Me.txtAgency.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtAgency.Size = New System.Drawing.Size(304, 20)
		Me.txtAgency.TabIndex = 1
		'
		'Label14
		'
		Me.Label14.BackColor = System.Drawing.SystemColors.Control
		Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label14.Location = New System.Drawing.Point(24, 216)
		Me.Label14.Name = "Label14"
		Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label14.Size = New System.Drawing.Size(272, 17)
		Me.Label14.TabIndex = 15
		Me.Label14.Text = "(Also sets English or Metric units for some features)"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.Color.Transparent
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(8, 174)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(216, 13)
		Me.Label2.TabIndex = 10
		Me.Label2.Text = "Magnetic Declination (Decimal Degrees):"
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.Color.Transparent
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(26, 201)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(269, 13)
		Me.Label7.TabIndex = 12
		Me.Label7.Text = "Go to Magnetic Declination Calculator Web site for:"
		'
		'Label13
		'
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label13.Location = New System.Drawing.Point(8, 120)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(137, 17)
		Me.Label13.TabIndex = 8
		Me.Label13.Text = "Data entry comments:"
		'
		'Label12
		'
		Me.Label12.BackColor = System.Drawing.SystemColors.Control
		Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label12.Location = New System.Drawing.Point(8, 96)
		Me.Label12.Name = "Label12"
		Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label12.Size = New System.Drawing.Size(150, 17)
		Me.Label12.TabIndex = 6
		Me.Label12.Text = "Permanent email:"
		'
		'Label11
		'
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label11.Location = New System.Drawing.Point(8, 72)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(150, 17)
		Me.Label11.TabIndex = 4
		Me.Label11.Text = "Permanent phone number:"
		'
		'Label10
		'
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label10.Location = New System.Drawing.Point(8, 48)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(150, 17)
		Me.Label10.TabIndex = 2
		Me.Label10.Text = "Name of data entry person:"
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label9.Location = New System.Drawing.Point(8, 24)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(150, 17)
		Me.Label9.TabIndex = 0
		Me.Label9.Text = "Agency in control of fire:"
		'
		'fraInfo
		'
		Me.fraInfo.BackColor = System.Drawing.SystemColors.Control
		Me.fraInfo.Controls.Add(Me.txtIncUnitId)
		Me.fraInfo.Controls.Add(Me.txtIncName)
		Me.fraInfo.Controls.Add(Me.txtIncNumber)
		Me.fraInfo.Controls.Add(Me.Label8)
		Me.fraInfo.Controls.Add(Me.Label1)
		Me.fraInfo.Controls.Add(Me.Label3)
		Me.fraInfo.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraInfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraInfo.Location = New System.Drawing.Point(12, 12)
		Me.fraInfo.Name = "fraInfo"
		Me.fraInfo.Padding = New System.Windows.Forms.Padding(0)
		Me.fraInfo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraInfo.Size = New System.Drawing.Size(474, 112)
		Me.fraInfo.TabIndex = 0
		Me.fraInfo.TabStop = False
		Me.fraInfo.Text = "Incident Identification (Required)"
		'
		'txtIncUnitId
		'
		Me.txtIncUnitId.AcceptsReturn = True
		Me.txtIncUnitId.BackColor = System.Drawing.SystemColors.Window
		Me.txtIncUnitId.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtIncUnitId.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtIncUnitId.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtIncUnitId.Location = New System.Drawing.Point(232, 48)
		Me.txtIncUnitId.MaxLength = 7
		Me.txtIncUnitId.Name = "txtIncUnitId"
		Me.txtIncUnitId.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtIncUnitId.Size = New System.Drawing.Size(79, 20)
		Me.txtIncUnitId.TabIndex = 3
		'
		'txtIncName
		'
		Me.txtIncName.AcceptsReturn = True
		Me.txtIncName.BackColor = System.Drawing.SystemColors.Window
		Me.txtIncName.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtIncName.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtIncName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtIncName.Location = New System.Drawing.Point(232, 20)
		Me.txtIncName.MaxLength = 40
		Me.txtIncName.Name = "txtIncName"
		Me.txtIncName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtIncName.Size = New System.Drawing.Size(235, 20)
		Me.txtIncName.TabIndex = 1
		'
		'txtIncNumber
		'
		Me.txtIncNumber.AcceptsReturn = True
		Me.txtIncNumber.BackColor = System.Drawing.SystemColors.Window
		Me.txtIncNumber.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtIncNumber.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtIncNumber.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtIncNumber.Location = New System.Drawing.Point(232, 80)
		Me.txtIncNumber.MaxLength = 8
		Me.txtIncNumber.Name = "txtIncNumber"
		Me.txtIncNumber.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtIncNumber.Size = New System.Drawing.Size(79, 20)
		Me.txtIncNumber.TabIndex = 5
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.Color.Transparent
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8.Location = New System.Drawing.Point(10, 53)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(221, 13)
		Me.Label8.TabIndex = 2
		Me.Label8.Text = "ICS System Unit ID (up to 7 Chars.):"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.Transparent
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(10, 25)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(213, 13)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Incident Name (up to 40 Chars.):"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.Color.Transparent
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(10, 84)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(215, 13)
		Me.Label3.TabIndex = 4
		Me.Label3.Text = "Fire Number (up to 8 Chars): "
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(491, 50)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(81, 27)
		Me.cmdCancel.TabIndex = 5
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(491, 17)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(81, 27)
		Me.cmdOK.TabIndex = 4
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'fraProjection
		'
		Me.fraProjection.BackColor = System.Drawing.SystemColors.Control
		Me.fraProjection.Controls.Add(Me.cbxCoordFormat)
		Me.fraProjection.Controls.Add(Me.cmdProjection)
		Me.fraProjection.Controls.Add(Me.Label4)
		Me.fraProjection.Controls.Add(Me.Label6)
		Me.fraProjection.Controls.Add(Me.lblProjection)
		Me.fraProjection.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraProjection.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraProjection.Location = New System.Drawing.Point(12, 381)
		Me.fraProjection.Name = "fraProjection"
		Me.fraProjection.Padding = New System.Windows.Forms.Padding(0)
		Me.fraProjection.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraProjection.Size = New System.Drawing.Size(474, 118)
		Me.fraProjection.TabIndex = 2
		Me.fraProjection.TabStop = False
		Me.fraProjection.Text = "Coordinate System (Required)"
		'
		'cbxCoordFormat
		'
		Me.cbxCoordFormat.BackColor = System.Drawing.SystemColors.Window
		Me.cbxCoordFormat.Cursor = System.Windows.Forms.Cursors.Default
		Me.cbxCoordFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbxCoordFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cbxCoordFormat.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cbxCoordFormat.Location = New System.Drawing.Point(224, 16)
		Me.cbxCoordFormat.Name = "cbxCoordFormat"
		Me.cbxCoordFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cbxCoordFormat.Size = New System.Drawing.Size(162, 22)
		Me.cbxCoordFormat.TabIndex = 1
		'
		'cmdProjection
		'
		Me.cmdProjection.BackColor = System.Drawing.SystemColors.Control
		Me.cmdProjection.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdProjection.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdProjection.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdProjection.Location = New System.Drawing.Point(224, 48)
		Me.cmdProjection.Name = "cmdProjection"
		Me.cmdProjection.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdProjection.Size = New System.Drawing.Size(215, 27)
		Me.cmdProjection.TabIndex = 1
		Me.cmdProjection.Text = "Select or set Spatial Reference..."
		Me.cmdProjection.UseVisualStyleBackColor = False
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.Color.Transparent
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(8, 20)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(199, 13)
		Me.Label4.TabIndex = 0
		Me.Label4.Text = "Preferred Lat/Lon Coordinate Format: "
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(10, 56)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(150, 17)
		Me.Label6.TabIndex = 2
		Me.Label6.Text = "Incident Spatial Reference:  "
		'
		'lblProjection
		'
		Me.lblProjection.BackColor = System.Drawing.SystemColors.Control
		Me.lblProjection.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblProjection.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblProjection.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblProjection.Location = New System.Drawing.Point(9, 80)
		Me.lblProjection.Name = "lblProjection"
		Me.lblProjection.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblProjection.Size = New System.Drawing.Size(437, 29)
		Me.lblProjection.TabIndex = 3
		Me.lblProjection.Text = "Unknown"
		'
		'fraGDB
		'
		Me.fraGDB.BackColor = System.Drawing.SystemColors.Control
		Me.fraGDB.Controls.Add(Me.radFile)
		Me.fraGDB.Controls.Add(Me.radAccess)
		Me.fraGDB.Controls.Add(Me.cmdBrowse)
		Me.fraGDB.Controls.Add(Me.txtIncGDB)
		Me.fraGDB.Controls.Add(Me.Label5)
		Me.fraGDB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraGDB.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraGDB.Location = New System.Drawing.Point(12, 509)
		Me.fraGDB.Name = "fraGDB"
		Me.fraGDB.Padding = New System.Windows.Forms.Padding(0)
		Me.fraGDB.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraGDB.Size = New System.Drawing.Size(474, 92)
		Me.fraGDB.TabIndex = 3
		Me.fraGDB.TabStop = False
		Me.fraGDB.Text = "Incident Personal GeoDatabase (Required)"
		'
		'radFile
		'
		Me.radFile.BackColor = System.Drawing.SystemColors.Control
		Me.radFile.Checked = True
		Me.radFile.Cursor = System.Windows.Forms.Cursors.Default
		Me.radFile.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.radFile.ForeColor = System.Drawing.SystemColors.ControlText
		Me.radFile.Location = New System.Drawing.Point(212, 38)
		Me.radFile.Name = "radFile"
		Me.radFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.radFile.Size = New System.Drawing.Size(119, 20)
		Me.radFile.TabIndex = 3
		Me.radFile.TabStop = True
		Me.radFile.Text = "File GeoDatabase"
		Me.radFile.UseVisualStyleBackColor = False
		'
		'radAccess
		'
		Me.radAccess.BackColor = System.Drawing.SystemColors.Control
		Me.radAccess.Cursor = System.Windows.Forms.Cursors.Default
		Me.radAccess.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.radAccess.ForeColor = System.Drawing.SystemColors.ControlText
		Me.radAccess.Location = New System.Drawing.Point(8, 38)
		Me.radAccess.Name = "radAccess"
		Me.radAccess.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.radAccess.Size = New System.Drawing.Size(137, 20)
		Me.radAccess.TabIndex = 1
		Me.radAccess.Text = "Personal GeoDatabase"
		Me.radAccess.UseVisualStyleBackColor = False
		'
		'cmdBrowse
		'
		Me.cmdBrowse.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBrowse.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdBrowse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBrowse.Location = New System.Drawing.Point(375, 63)
		Me.cmdBrowse.Name = "cmdBrowse"
		Me.cmdBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdBrowse.Size = New System.Drawing.Size(89, 24)
		Me.cmdBrowse.TabIndex = 6
		Me.cmdBrowse.Text = "Browse..."
		Me.cmdBrowse.UseVisualStyleBackColor = False
		'
		'txtIncGDB
		'
		Me.txtIncGDB.AcceptsReturn = True
		Me.txtIncGDB.BackColor = System.Drawing.SystemColors.Window
		Me.txtIncGDB.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtIncGDB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtIncGDB.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtIncGDB.Location = New System.Drawing.Point(6, 64)
		Me.txtIncGDB.MaxLength = 0
		Me.txtIncGDB.Name = "txtIncGDB"
		Me.txtIncGDB.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtIncGDB.Size = New System.Drawing.Size(361, 20)
		Me.txtIncGDB.TabIndex = 5
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(8, 16)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(433, 17)
		Me.Label5.TabIndex = 0
		Me.Label5.Text = "Personal Geodatabase file to hold the incident data:"
		'
		'frmFIMTInfo
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.ClientSize = New System.Drawing.Size(582, 607)
		Me.ControlBox = False
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.fraInfo)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.fraProjection)
		Me.Controls.Add(Me.fraGDB)
		Me.DoubleBuffered = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmFIMTInfo"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Incident Information"
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.fraInfo.ResumeLayout(False)
		Me.fraInfo.PerformLayout()
		Me.fraProjection.ResumeLayout(False)
		Me.fraGDB.ResumeLayout(False)
		Me.fraGDB.PerformLayout()
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class
