<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFireMetaDataNet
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
        Me.components = New System.ComponentModel.Container
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.dtCaptureTime = New System.Windows.Forms.DateTimePicker
        Me.dtCaptureDate = New System.Windows.Forms.DateTimePicker
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cmbCorrection = New System.Windows.Forms.ComboBox
        Me.cmbTravelMethod = New System.Windows.Forms.ComboBox
        Me.cmbGPSType = New System.Windows.Forms.ComboBox
        Me.cmbMapScale = New System.Windows.Forms.ComboBox
        Me.cmbImageType = New System.Windows.Forms.ComboBox
        Me.cmbSource = New System.Windows.Forms.ComboBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtComments = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.txtPhone = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtContact = New System.Windows.Forms.TextBox
        Me.txtAgency = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtAccuracy = New System.Windows.Forms.TextBox
        Me.txtDatum = New System.Windows.Forms.TextBox
        Me.txtUnits = New System.Windows.Forms.TextBox
        Me.txtProjection = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(445, 555)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 3
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 4
        Me.Cancel_Button.Text = "Cancel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.dtCaptureTime)
        Me.GroupBox1.Controls.Add(Me.dtCaptureDate)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 19)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(399, 80)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Date/Time"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Capture Time"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Capture Date"
        '
        'dtCaptureTime
        '
        Me.dtCaptureTime.CustomFormat = "HHmm"
        Me.dtCaptureTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtCaptureTime.Location = New System.Drawing.Point(168, 43)
        Me.dtCaptureTime.Name = "dtCaptureTime"
        Me.dtCaptureTime.ShowUpDown = True
        Me.dtCaptureTime.Size = New System.Drawing.Size(210, 20)
        Me.dtCaptureTime.TabIndex = 3
        '
        'dtCaptureDate
        '
        Me.dtCaptureDate.CustomFormat = "yyyyMMdd"
        Me.dtCaptureDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtCaptureDate.Location = New System.Drawing.Point(168, 17)
        Me.dtCaptureDate.Name = "dtCaptureDate"
        Me.dtCaptureDate.Size = New System.Drawing.Size(210, 20)
        Me.dtCaptureDate.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmbCorrection)
        Me.GroupBox2.Controls.Add(Me.cmbTravelMethod)
        Me.GroupBox2.Controls.Add(Me.cmbGPSType)
        Me.GroupBox2.Controls.Add(Me.cmbMapScale)
        Me.GroupBox2.Controls.Add(Me.cmbImageType)
        Me.GroupBox2.Controls.Add(Me.cmbSource)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.txtComments)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.txtEmail)
        Me.GroupBox2.Controls.Add(Me.txtPhone)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.txtContact)
        Me.GroupBox2.Controls.Add(Me.txtAgency)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtAccuracy)
        Me.GroupBox2.Controls.Add(Me.txtDatum)
        Me.GroupBox2.Controls.Add(Me.txtUnits)
        Me.GroupBox2.Controls.Add(Me.txtProjection)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 105)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(399, 475)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Source Information"
        '
        'cmbCorrection
        '
        Me.cmbCorrection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCorrection.Location = New System.Drawing.Point(168, 407)
        Me.cmbCorrection.Name = "cmbCorrection"
        Me.cmbCorrection.Size = New System.Drawing.Size(210, 21)
        Me.cmbCorrection.TabIndex = 27
        '
        'cmbTravelMethod
        '
        Me.cmbTravelMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTravelMethod.Location = New System.Drawing.Point(168, 382)
        Me.cmbTravelMethod.Name = "cmbTravelMethod"
        Me.cmbTravelMethod.Size = New System.Drawing.Size(210, 21)
        Me.cmbTravelMethod.TabIndex = 25
        '
        'cmbGPSType
        '
        Me.cmbGPSType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGPSType.Location = New System.Drawing.Point(168, 355)
        Me.cmbGPSType.Name = "cmbGPSType"
        Me.cmbGPSType.Size = New System.Drawing.Size(210, 21)
        Me.cmbGPSType.TabIndex = 23
        '
        'cmbMapScale
        '
        Me.cmbMapScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMapScale.Location = New System.Drawing.Point(168, 276)
        Me.cmbMapScale.Name = "cmbMapScale"
        Me.cmbMapScale.Size = New System.Drawing.Size(210, 21)
        Me.cmbMapScale.TabIndex = 17
        '
        'cmbImageType
        '
        Me.cmbImageType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbImageType.Location = New System.Drawing.Point(168, 224)
        Me.cmbImageType.Name = "cmbImageType"
        Me.cmbImageType.Size = New System.Drawing.Size(210, 21)
        Me.cmbImageType.TabIndex = 13
        '
        'cmbSource
        '
        Me.cmbSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSource.Location = New System.Drawing.Point(168, 196)
        Me.cmbSource.Name = "cmbSource"
        Me.cmbSource.Size = New System.Drawing.Size(210, 21)
        Me.cmbSource.TabIndex = 11
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(22, 140)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(132, 13)
        Me.Label17.TabIndex = 8
        Me.Label17.Text = "Data collection comments:"
        '
        'txtComments
        '
        Me.txtComments.Location = New System.Drawing.Point(168, 133)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComments.Size = New System.Drawing.Size(210, 56)
        Me.txtComments.TabIndex = 9
        Me.txtComments.Text = "txtComments"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(22, 114)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(103, 13)
        Me.Label15.TabIndex = 6
        Me.Label15.Text = "Data collector email:"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(22, 88)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(109, 13)
        Me.Label16.TabIndex = 4
        Me.Label16.Text = "Data collector phone:"
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(168, 107)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(210, 20)
        Me.txtEmail.TabIndex = 7
        Me.txtEmail.Text = "txtEmail"
        '
        'txtPhone
        '
        Me.txtPhone.Location = New System.Drawing.Point(168, 81)
        Me.txtPhone.Name = "txtPhone"
        Me.txtPhone.Size = New System.Drawing.Size(210, 20)
        Me.txtPhone.TabIndex = 5
        Me.txtPhone.Text = "txtPhone"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(22, 62)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(116, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Data collection person:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(22, 36)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(119, 13)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Data collection agency:"
        '
        'txtContact
        '
        Me.txtContact.Location = New System.Drawing.Point(168, 55)
        Me.txtContact.Name = "txtContact"
        Me.txtContact.Size = New System.Drawing.Size(210, 20)
        Me.txtContact.TabIndex = 3
        Me.txtContact.Text = "txtContact"
        '
        'txtAgency
        '
        Me.txtAgency.Location = New System.Drawing.Point(168, 29)
        Me.txtAgency.Name = "txtAgency"
        Me.txtAgency.Size = New System.Drawing.Size(210, 20)
        Me.txtAgency.TabIndex = 1
        Me.txtAgency.Text = "txtAgency"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(22, 442)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(55, 13)
        Me.Label12.TabIndex = 28
        Me.Label12.Text = "Accuracy:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(22, 416)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(85, 13)
        Me.Label11.TabIndex = 26
        Me.Label11.Text = "GPS Differential:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(22, 389)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(104, 13)
        Me.Label10.TabIndex = 24
        Me.Label10.Text = "GPS Travel Method:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(22, 362)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(59, 13)
        Me.Label9.TabIndex = 22
        Me.Label9.Text = "GPS Type:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(22, 335)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 13)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "Datum:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(22, 309)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(34, 13)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Units:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(22, 283)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 13)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Map Scale:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(22, 256)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 13)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Projection:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 230)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Image Type:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 193)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Source:"
        '
        'txtAccuracy
        '
        Me.txtAccuracy.Location = New System.Drawing.Point(168, 435)
        Me.txtAccuracy.Name = "txtAccuracy"
        Me.txtAccuracy.Size = New System.Drawing.Size(210, 20)
        Me.txtAccuracy.TabIndex = 29
        Me.txtAccuracy.Text = "txtAccuracy"
        '
        'txtDatum
        '
        Me.txtDatum.Location = New System.Drawing.Point(168, 328)
        Me.txtDatum.Name = "txtDatum"
        Me.txtDatum.Size = New System.Drawing.Size(210, 20)
        Me.txtDatum.TabIndex = 21
        Me.txtDatum.Text = "txtDatum"
        '
        'txtUnits
        '
        Me.txtUnits.Location = New System.Drawing.Point(168, 302)
        Me.txtUnits.Name = "txtUnits"
        Me.txtUnits.Size = New System.Drawing.Size(210, 20)
        Me.txtUnits.TabIndex = 19
        Me.txtUnits.Text = "txtUnits"
        '
        'txtProjection
        '
        Me.txtProjection.Location = New System.Drawing.Point(168, 249)
        Me.txtProjection.Name = "txtProjection"
        Me.txtProjection.Size = New System.Drawing.Size(210, 20)
        Me.txtProjection.TabIndex = 15
        Me.txtProjection.Text = "txtProjection"
        '
        'frmFireMetaDataNet
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(603, 596)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFireMetaDataNet"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Feature-Level Metadata"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents dtCaptureDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtCaptureTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtAccuracy As System.Windows.Forms.TextBox
    Friend WithEvents txtDatum As System.Windows.Forms.TextBox
    Friend WithEvents txtUnits As System.Windows.Forms.TextBox
    Friend WithEvents txtProjection As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents txtPhone As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtContact As System.Windows.Forms.TextBox
    Friend WithEvents txtAgency As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents cmbTravelMethod As System.Windows.Forms.ComboBox
    Friend WithEvents cmbGPSType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMapScale As System.Windows.Forms.ComboBox
    Friend WithEvents cmbImageType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSource As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCorrection As System.Windows.Forms.ComboBox
End Class
