' Collects capture metadata in a dialog: a capture date and time, six coded values drawn from
' geodatabase domains, and free-text source and contact details. Setting CurrentWorkspace fills
' the coded-value combo boxes from the workspace's domains, so it must come before the coded FIMT_
' properties are read or set, which hand their combo box to GetCodedValue or SetCodedValue. OK and
' Cancel hide the form rather than dispose it, so the caller reads Cancelled and the FIMT_
' properties from the same instance afterwards. Option Compare Text makes string comparisons here,
' including the domain-name Select Case, ignore case.
Option Compare Text

Imports ESRI.ArcGIS.Geodatabase

Public Class frmFireMetaDataNet
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()


        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Hiding keeps the form and its controls alive, so the entered values can still be read
    ''' through the properties after the dialog returns.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        bCancelled = False
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Cancel does the same as OK but records bCancelled as True, so the caller can tell the two
    ''' apart through Cancelled.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        bCancelled = True
        Me.Hide()

    End Sub

#End Region

    ''' <summary>
    ''' Starts False and changes only in the two button handlers; a form closed any other way
    ''' reports False.
    ''' </summary>
    Private bCancelled As Boolean
    Private m_pWS As ESRI.ArcGIS.Geodatabase.IWorkspace
    Private m_pWSDomains As ESRI.ArcGIS.Geodatabase.IWorkspaceDomains
    Public WriteOnly Property CurrentWorkspace() As ESRI.ArcGIS.Geodatabase.IWorkspace

        Set(ByVal value As ESRI.ArcGIS.Geodatabase.IWorkspace)
            m_pWS = value
            ' The same workspace object is taken as IWorkspaceDomains, and this conversion runs
            ' outside the Try block in InitializeDomains.
            m_pWSDomains = m_pWS

            ' Each assignment rebuilds the combo boxes for every matching domain, clearing their
            ' earlier items first.
            InitializeDomains()
        End Set

    End Property

    Public ReadOnly Property Cancelled() As Boolean

        Get
            Return bCancelled
        End Get

    End Property

    Public Property FIMT_CaptureDate() As Date

        Get
            Dim dateText As Date
            dateText = dtCaptureDate.Value

            Return dateText
        End Get

        Set(ByVal value As Date)
            dtCaptureDate.Value = value
        End Set

    End Property

    Public Property FIMT_CaptureTime() As String

        Get

            Dim sDate As String
            ' "HHmm" yields four 24-hour digits, e.g. 2:05 PM becomes "1405", the same shape the
            ' setter parses.
            sDate = dtCaptureTime.Value.ToString("HHmm")
            Return sDate

        End Get

        Set(ByVal value As String)

            ' The value needs at least four digit characters, hours then minutes: "1405" gives
            ' 14:05. The 2099-01-01 date only carries the time. A shorter string makes Substring
            ' throw, non-digits make CInt throw, and hours above 23 make the DateTime constructor
            ' throw.
            Dim dtValue As DateTime = New DateTime(2099, 1, 1, CInt(value.Substring(0, 2)), CInt(value.Substring(2, 2)), 0)
            dtCaptureTime.Value = dtValue

        End Set

    End Property

    ''' <summary>
    ''' Each coded property pairs with the combo box that InitializeDomains fills from one named
    ''' domain; this one uses the "FIMTGPSCorrection" domain.
    ''' </summary>
    Public Property FIMT_GPSDifferentialCorrection() As Integer
        Get
            Return GetCodedValue(cmbCorrection)
        End Get
        Set(ByVal Value As Integer)
            SetCodedValue(Value, cmbCorrection)
        End Set
    End Property

    Public Property FIMT_DigitizedSource() As Integer
        Get
            Return GetCodedValue(cmbSource)
        End Get
        Set(ByVal Value As Integer)
            SetCodedValue(Value, cmbSource)
        End Set
    End Property

    Public Property FIMT_SourceMapScale() As Integer
        Get
            Return GetCodedValue(cmbMapScale)
        End Get
        Set(ByVal Value As Integer)
            SetCodedValue(Value, cmbMapScale)
        End Set
    End Property

    Public Property FIMT_GPSTravelMethod() As Integer
        Get
            Return GetCodedValue(cmbTravelMethod)
        End Get
        Set(ByVal Value As Integer)
            SetCodedValue(Value, cmbTravelMethod)
        End Set
    End Property

    Public Property FIMT_GPSType() As Integer
        Get
            Return GetCodedValue(cmbGPSType)
        End Get
        Set(ByVal Value As Integer)
            SetCodedValue(Value, cmbGPSType)
        End Set
    End Property

    Public Property FIMT_ImageType() As Integer
        Get
            Return GetCodedValue(cmbImageType)
        End Get
        Set(ByVal Value As Integer)
            SetCodedValue(Value, cmbImageType)
        End Set
    End Property

    Public Property FIMT_SourceProjection() As String

        Get
            Dim sText As String
            ' Projection and units come back trimmed; the datum and the later text properties
            ' return the box text exactly as typed.
            sText = Trim(txtProjection.Text)
            Return sText
        End Get

        Set(ByVal value As String)
            txtProjection.Text = value
        End Set

    End Property

    Public Property FIMT_SourceUnits() As String

        Get
            Dim sText As String
            sText = Trim(txtUnits.Text)
            Return sText
        End Get

        Set(ByVal value As String)


            txtUnits.Text = value
        End Set

    End Property

    Public Property FIMT_SourceDatum() As String

        Get
            Dim sText As String
            sText = txtDatum.Text
            Return sText
        End Get
        Set(ByVal value As String)


            txtDatum.Text = value
        End Set

    End Property

    Public Property FIMT_Accuracy() As String

        Get
            Dim sText As String
            sText = txtAccuracy.Text
            Return sText
        End Get
        Set(ByVal value As String)


            txtAccuracy.Text = value
        End Set

    End Property

    Public Property FIMT_Agency() As String

        Get
            Dim sText As String
            sText = txtAgency.Text
            Return sText
        End Get
        Set(ByVal value As String)

            txtAgency.Text = value
        End Set

    End Property

    Public Property FIMT_Contact() As String

        Get
            Dim sText As String
            sText = txtContact.Text
            Return sText
        End Get
        Set(ByVal value As String)


            txtContact.Text = value
        End Set

    End Property

    Public Property FIMT_Phone() As String

        Get
            Dim sText As String
            sText = txtPhone.Text
            Return sText
        End Get
        Set(ByVal value As String)


            txtPhone.Text = value
        End Set

    End Property

    Public Property FIMT_Email() As String

        Get
            Dim sText As String
            sText = txtEmail.Text
            Return sText
        End Get
        Set(ByVal value As String)


            txtEmail.Text = value
        End Set

    End Property

    Public Property FIMT_Comments() As String

        Get
            Dim sText As String
            sText = txtComments.Text
            Return sText
        End Get
        Set(ByVal value As String)


            txtComments.Text = value
        End Set

    End Property

    Private Sub InitializeDomains()

        Dim bOK As Boolean
        Dim i As Integer
        Dim cmbBox As ComboBox
        Dim cvi As clsCVDItem
        Dim CVD As ESRI.ArcGIS.Geodatabase.ICodedValueDomain
        Dim Dom As ESRI.ArcGIS.Geodatabase.IDomain
        Dim Doms As ESRI.ArcGIS.Geodatabase.IEnumDomain

        Try

            ' Walks every domain in the workspace; Next returns Nothing after the last one, which
            ' ends the loop.
            Doms = m_pWSDomains.Domains
            Dom = Doms.Next

            ' Set to Nothing up front; it is only used after a name match has assigned it.
            cmbBox = Nothing


            Do Until Dom Is Nothing


                bOK = False
                ' Only these six names load anything; every other domain is skipped. A second
                ' domain with one of these names would clear and refill the same box.
                Select Case Dom.Name

                    Case "FIMTGPSType"
                        bOK = True
                        cmbBox = cmbGPSType
                    Case "FIMTSourceMapScale"
                        bOK = True
                        cmbBox = cmbMapScale
                    Case "FIMTDigitizedSource"
                        bOK = True
                        cmbBox = cmbSource
                    Case "FIMTGPSTravelMethod"
                        bOK = True
                        cmbBox = cmbTravelMethod
                    Case "FIMTGPSCorrection"
                        bOK = True
                        cmbBox = cmbCorrection
                    Case "FIMTImageType"
                        bOK = True
                        cmbBox = cmbImageType
                End Select

                If bOK = True Then
                    'Set reference to current Domain
                    CVD = CType(Dom, ICodedValueDomain)

                    'Clear comboBox
                    cmbBox.Items.Clear()

                    'Load domain objects into comboBox

                    For i = 0 To CVD.CodeCount - 1
                        ' Each code is converted with CType to Integer, paired with its
                        ' description, and added as a clsCVDItem. A code that cannot convert
                        ' throws, ending the whole loop with this box partly filled and later
                        ' domains not loaded.
                        cvi = New clsCVDItem(CType(CVD.Value(i), Integer), CVD.Name(i))
                        cmbBox.Items.Add(cvi)
                    Next

                End If

                ' Advancing here is required; without it the loop would run forever on one domain.
                Dom = Doms.Next

            Loop

        Catch ex As Exception

            ' Failures go to m_pLog.HandleErrorNET with the full exception text instead of
            ' reaching the caller of CurrentWorkspace.
            m_pLog.HandleErrorNET("Extension", ex.ToString)

        End Try

    End Sub

    Private Sub txtAccuracy_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAccuracy.Leave
        ' An empty box is accepted. Text IsNumeric rejects, such as "abc", is cleared before the
        ' message, so the field never keeps a non-numeric value, while "12.5" passes unchanged.
        If IsNumeric(txtAccuracy.Text) = False And txtAccuracy.Text <> "" Then
            txtAccuracy.Text = ""
            MsgBox("All entries into the 'Accuracy' field must be numeric.", MsgBoxStyle.Critical, "Accuracy")
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub
End Class
