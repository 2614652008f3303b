' Collects and edits an incident's descriptive fields, its projected coordinate system, its
' coordinate display format and the location of its geodatabase, and lets the caller read them
' back through Friend properties backed by controls or private fields. The caller sets IncMode
' before showing the form, because that setter fills the dropdowns and enables or locks controls,
' and Load checks the same mode. OK and Cancel only hide the form and set the flag read through
' Cancelled. The last projection and coordinate format are stored in small text files under
' ResourceFolder and restored for new incidents. Option Compare Text makes every "=" string
' comparison here case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports System.IO
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.CatalogUI

Partial Friend Class frmFIMTInfo
	Inherits System.Windows.Forms.Form

	'Holds the incident spatial reference
	Private mpIncSpaRef As ISpatialReference

	'Holds the name, path and type of this incidents geodatabase (personal or file)
	Private msGDBName As String
	Private msGDBPath As String
	Private msGDBType As String

	'Holds the mode (new or open)
	Private mMode As FIMTINFOMODE

	''' <summary>
	''' Maps each declination region name to its URL; it is filled by GetDeclinationSites or by the
	''' MagneticDeclinationSites setter, and read by the website button.
	''' </summary>
	Private m_dctMagDecSites As Collections.Specialized.ListDictionary
	'Incident Cancelled
	Private IncCancelled As Boolean

	''' <summary>
	''' Only ever cleared, in FormClosed.
	''' </summary>
	Private mCursor As Image
	''' <summary>
	''' Created once in Load and reused by each browse, so its filter, title and caption are set
	''' again before every use.
	''' </summary>
	Private dialog As IGxDialog

    Private Sub frmFIMTInfo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ' Load runs when the form is first shown: a new incident starts from the saved
            ' projection, an existing one keeps the value assigned through IncSpatRef.
            Dim insr As ISpatialReference = GetLastSpatialReference()
            If insr IsNot Nothing AndAlso mMode = FIMTINFOMODE.FIMTINFOMODE_NEW Then
                SetSpatialReference(insr)
            End If
            dialog = New GxDialogClass()
            UpdateGdbName()
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Each file holds a single integer as text: a projection factory code in one, a combo index in
    ''' the other.
    ''' </summary>
    Private srFile As String = ResourceFolder & "LastSpatialRef.txt"
    Private cfFile As String = ResourceFolder & "LastCoordFormat.txt"

    ''' <summary>
    ''' A missing file, text that is not an integer, or a code the environment rejects all give
    ''' Nothing, so a bad file never stops the form from loading.
    ''' </summary>
    Private Function GetLastSpatialReference() As ISpatialReference
        If File.Exists(srFile) Then
            Dim lastSrCode As String = File.ReadAllText(srFile)
            Dim srCode% = -1
            If Integer.TryParse(lastSrCode, srCode) Then
                Try
                    Return MakeSpatialReference(CType(srCode, esriSRProjCSType))
                Catch
                End Try
            End If
        End If
        Return Nothing
    End Function
    Private Sub SaveLastSpatialReference(ByVal sr As ISpatialReference)
        If sr IsNot Nothing Then
            ' Negative factory codes are not written, so the file keeps its previous value.
            If (sr.FactoryCode < 0) Then
                Return
            End If
            File.WriteAllText(srFile, sr.FactoryCode.ToString())
        End If
    End Sub

    ''' <summary>
    ''' Returns 1, the second format item, when nothing was saved. The value is not range-checked: a
    ''' stored 5 makes LoadDropdowns throw at SelectedIndex, which skips loading the declination
    ''' sites.
    ''' </summary>
    Private Function GetLastCoordFormat() As Integer
        If File.Exists(cfFile) Then
            Dim lastCoordFormatCode As String = File.ReadAllText(cfFile)
            Dim coordFormatCode% = -1
            If Integer.TryParse(lastCoordFormatCode, coordFormatCode) Then
                Try
                    Return coordFormatCode
                Catch
                End Try
            End If
        End If
        Return 1
    End Function
    Private Sub SaveLastCoordFormat(ByVal index As Integer)
        File.WriteAllText(cfFile, index.ToString())
    End Sub
    ''' <summary>
    ''' Builds a predefined projected system from its factory code and gives it a domain from the
    ''' system's horizon and a default XY tolerance. An invalid code throws, and
    ''' GetLastSpatialReference catches that.
    ''' </summary>
    Public Function MakeSpatialReference(ByVal coordinateSystem As esriSRProjCSType) As ISpatialReference
        Dim spatialReferenceEnvironment As New SpatialReferenceEnvironmentClass()

        Dim spatialReferenceResolution = TryCast(spatialReferenceEnvironment.CreateProjectedCoordinateSystem(CType(coordinateSystem, Integer)), ISpatialReferenceResolution)
        spatialReferenceResolution.ConstructFromHorizon()

        Dim spatialReferenceTolerance = TryCast(spatialReferenceResolution, ISpatialReferenceTolerance)
        spatialReferenceTolerance.SetDefaultXYTolerance()
        Return TryCast(spatialReferenceResolution, ISpatialReference)
    End Function

    Private Sub frmFIMTInfo_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As CloseReason = eventArgs.CloseReason
        Try
            ' Closing the shown form, or closing it from code after Cancel, counts as cancelled.
            ' Close() from code after OK also reports UserClosing, and saves the last projection
            ' and format, as other reasons such as owner closing or shutdown do.
            If UnloadMode = CloseReason.UserClosing AndAlso (Me.Visible OrElse IncCancelled) Then
                IncCancelled = True
                Exit Sub
            End If
            SaveLastSpatialReference(mpIncSpaRef)
            SaveLastCoordFormat(cbxCoordFormat.SelectedIndex)
        Catch ex As Exception
            LogError(ex.ToString)
            ' Puts back the Cancel value read at entry, so an error while saving leaves the close
            ' as it was.
            eventArgs.Cancel = Cancel
        End Try
    End Sub

    Private Sub frmFIMTInfo_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            mCursor = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub radAccess_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles radAccess.CheckedChanged
        ' eventSender is late bound here, which works only because Option Strict is off. Going
        ' through IncGDBType sets both radios again, but since they already match, no further
        ' CheckedChanged fires.
        If eventSender.Checked Then
            radFile.Checked = False
            IncGDBType = "mdb"
        End If
    End Sub

    Private Sub radFile_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles radFile.CheckedChanged
        If eventSender.Checked Then
            radAccess.Checked = False
            IncGDBType = "gdb"
        End If
    End Sub

    Private Sub cmdGoToMagDecWebSite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGoToMagDecWebSite.Click
        Try
            ' With nothing selected the index is -1 and Items throws, so the click is logged and
            ' nothing opens. Keys are compared as strings because they are raw field values from
            ' the table.
            Dim site As String = CStr(cbxDeclinationSites.Items(cbxDeclinationSites.SelectedIndex))
            For Each key In m_dctMagDecSites.Keys()
                If key.ToString = site Then
                    RunOpenInBrowser(m_dctMagDecSites(key))
                    Return
                End If
            Next
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Try
            IncCancelled = True
            Me.Hide()
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' Checks run in a fixed order and stop at the first failure, which shows a message and
        ' focuses the offending control. The form is hidden with IncCancelled False only after
        ' every check passes.
        Try
            If txtIncName.Text = "" Then
                MsgBox("Please enter an Incident Name.", CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "New Incident")
                txtIncName.Focus()
                Exit Sub
            End If
            If txtIncNumber.Text = "" Then
                MsgBox("Please enter an Incident Number.", CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "New Incident")
                txtIncNumber.Focus()
                Exit Sub
            End If
            If txtIncUnitId.Text = "" Then
                MsgBox("Please enter an Incident Unit Id.", CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "New Incident")
                txtIncUnitId.Focus()
                Exit Sub
            End If
            If cbxCoordFormat.SelectedIndex = -1 Then
                MsgBox("Please select a Coordinate Format.", CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "New Incident")
                cbxCoordFormat.Focus()
                Exit Sub
            End If
            If mpIncSpaRef Is Nothing Then
                MsgBox("Please select a PROJECTED Coordinate System.", CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "New Incident")
                cmdProjection.Focus()
                Exit Sub
            End If
            ' Catches the placeholder UnknownCoordinateSystemClass that IncMode assigns for a new
            ' incident, so OK is refused until a real projection is chosen.
            If StrComp(LCase(mpIncSpaRef.Name), "unknown", CompareMethod.Text) = 0 Then
                MsgBox("Please select a PROJECTED Coordinate System.", CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "New Incident")
                cmdProjection.Focus()
                Exit Sub
            End If
            If TypeOf mpIncSpaRef IsNot IProjectedCoordinateSystem Then
                MsgBox("Please select a PROJECTED Coordinate System.", CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "New Incident - Coordinate System")
                cmdProjection.Focus()
                Exit Sub
            End If
            If String.IsNullOrEmpty(txtIncGDB.Text) Then
                MsgBox("Please select a Personal Geodatabase.", CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "New Incident")
                txtIncGDB.Focus()
                Exit Sub
            End If
            IncCancelled = False
            Me.Hide()
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdProjection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdProjection.Click
        Try
            Dim spatialRefDialog As New SpatialReferenceDialog
            Dim newSpatRef As ISpatialReference
            ' The dialog opens on the current reference. A Nothing or non-projected result is
            ' rejected by SetSpatialReference, which keeps the previous value.
            newSpatRef = spatialRefDialog.DoModalEdit(mpIncSpaRef, True, False, False, False, False, Me.Handle.ToInt32)
            SetSpatialReference(newSpatRef)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub SetSpatialReference(ByVal pSpatRef As ISpatialReference)
        Try
            ' TypeOf on Nothing is False, so a Nothing argument also lands here and shows the
            ' message.
            If TypeOf pSpatRef IsNot IProjectedCoordinateSystem Then
                MsgBox("Please select a PROJECTED Coordinate System.", CType(MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MsgBoxStyle), "New Incident - Coordinate System")
                cmdProjection.Focus()
                Exit Sub
            End If
            Dim controlPrecision As IControlPrecision2 = CType(pSpatRef, IControlPrecision2)
            ' High precision is set before the domain is built from the horizon, so the default
            ' resolutions and tolerances below are computed for it.
            controlPrecision.IsHighPrecision = True

            Dim spatRefResolution As ISpatialReferenceResolution = CType(pSpatRef, ISpatialReferenceResolution)
            spatRefResolution.ConstructFromHorizon()
            spatRefResolution.SetDefaultXYResolution()
            spatRefResolution.SetDefaultZResolution()
            spatRefResolution.SetDefaultMResolution()

            Dim spatRefTolerance As ISpatialReferenceTolerance = CType(pSpatRef, ISpatialReferenceTolerance)
            spatRefTolerance.SetDefaultXYTolerance()
            spatRefTolerance.SetDefaultZTolerance()
            spatRefTolerance.SetDefaultMTolerance()

            ' The field is assigned only after the reference is fully configured, so a failure
            ' part way through leaves the old reference in place.
            mpIncSpaRef = pSpatRef
            SetSpatRefDesc()

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub LoadDropdowns()
        Try
            'add the combobox items 
            Dim degOpt1 As New DegFormatObj("Decimal Degrees", FIMTCoordinateFormat.FIMTDecimalDegrees)
            cbxCoordFormat.Items.Add(degOpt1)
            Dim degOpt2 As New DegFormatObj("Degree Decimal Minutes", FIMTCoordinateFormat.FIMTDegDecimalMinutes)
            cbxCoordFormat.Items.Add(degOpt2)
            Dim degOpt3 As New DegFormatObj("Degree Minute Second", FIMTCoordinateFormat.FIMTDegMinSec)
            cbxCoordFormat.Items.Add(degOpt3)

            'specify display and value member
            cbxCoordFormat.DisplayMember = "DegStr"
            cbxCoordFormat.ValueMember = "DegFmt"

            cbxCoordFormat.SelectedIndex = GetLastCoordFormat()

            ' Runs after the format selection. If that selection throws, the declination sites are
            ' never loaded.
            m_dctMagDecSites = GetDeclinationSites()

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub RunOpenInBrowser(ByRef sUrl As Object)
        Try
            Process.Start(sUrl.ToString)
        Catch err As Win32Exception
            ' Only a Win32Exception with this specific error code is shown to the user; any other
            ' Win32Exception is swallowed without logging.
            If (err.ErrorCode = &H80004005) Then
                MsgBox(err.Message, vbCritical, "Browser Error")
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
    Private Sub SetSpatRefDesc()
        Try
            Dim sText As String = ""
            ' Throws if no reference is set; the error is logged and the label keeps its old text.
            sText = mpIncSpaRef.Name + vbCrLf
            lblProjection.Text = sText
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the Region and URL columns of the FIMT_DeclinationSites table in the template personal
    ''' geodatabase. Each region is added to the combo and to the returned dictionary. A duplicate
    ''' region makes ListDictionary.Add throw, and an empty table makes SelectedIndex = 0 throw;
    ''' either way the function returns Nothing, even though combo items may already have been
    ''' added.
    ''' </summary>
    Private Function GetDeclinationSites() As Collections.Specialized.ListDictionary
        Try
            Dim tableHasRows As Boolean = False
            Dim retListDict As New Collections.Specialized.ListDictionary
            'get a reference to the feature workspace
            Dim factoryType As Type
            ' The factory type comes from a late-bound COM object created by ProgID, then a fresh
            ' instance of that type is created.
            factoryType = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory").GetType()
            Dim workspaceFactory = TryCast(Activator.CreateInstance(factoryType), IWorkspaceFactory)

            'get a reference to the workspace
            Dim featureWorkspace = TryCast(workspaceFactory.OpenFromFile(ResourceFolder & "FIMT_Template.mdb", 0), IFeatureWorkspace)

            Dim cursor As ICursor = Nothing

            Dim table As ITable = featureWorkspace.OpenTable("FIMT_DeclinationSites")
            Dim iRegion As Integer = table.Fields.FindField("Region")
            Dim iUrl As Integer = table.Fields.FindField("URL")
            Dim row As IRow
            tableHasRows = False
            Using comReleaser As New ComReleaser
                ' A recycling cursor can return the same row object on each NextRow, so the row is
                ' handed to the releaser only once. The releaser frees the cursor and row when the
                ' Using block ends.
                cursor = table.Search(Nothing, True)
                If cursor IsNot Nothing Then comReleaser.ManageLifetime(cursor)
                If cursor IsNot Nothing Then
                    row = cursor.NextRow
                    While row IsNot Nothing
                        If Not tableHasRows Then
                            tableHasRows = True
                            comReleaser.ManageLifetime(row)
                        End If
                        cbxDeclinationSites.Items.Add(row.Value(iRegion))
                        retListDict.Add(row.Value(iRegion), row.Value(iUrl))
                        row = cursor.NextRow
                    End While
                End If
            End Using
            cbxDeclinationSites.SelectedIndex = 0
            cursor = Nothing
            Return retListDict
        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing
        End Try
    End Function

    'Provides the newly created incidents geodatabase name
    Friend Property IncGDBName() As String
        Get
            ' Holds the name without an extension; UpdateGdbName adds the extension from
            ' IncGDBType.
            IncGDBName = msGDBName
        End Get
        Set(ByVal Value As String)
            'strips off .gdb or .mdb if applicable
            If Value.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) = True Then
                Value = Value.Substring(0, Value.Length - 4)
            End If
            If Value.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) = True Then
                Value = Value.Substring(0, Value.Length - 4)
            End If
            msGDBName = Value
        End Set
    End Property

    'Provides the newly created incidents geodatabase path
    Friend Property IncGDBPath() As String
        Get
            ' The first read defaults to the ArcGIS folder under My Documents and stores it. If
            ' that folder does not exist, "" is returned without being stored, so the check runs
            ' again on the next read.
            If String.IsNullOrEmpty(msGDBPath) Then
                Dim strDefault As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\ArcGIS"
                If Directory.Exists(strDefault) Then
                    msGDBPath = strDefault
                Else
                    Return ""
                End If
            End If
            Return msGDBPath
        End Get
        Set(ByVal Value As String)
            msGDBPath = Value
        End Set
    End Property

    'Provides the newly created incidents geodatabase type
    Friend Property IncGDBType() As String
        Get
            IncGDBType = msGDBType
        End Get
        Set(ByVal Value As String)
            msGDBType = Value
            ' Any value other than "gdb" selects the personal geodatabase radio, but the field
            ' keeps the value exactly as given.
            If Value = "gdb" Then
                radFile.Checked = True
                radAccess.Checked = False
            Else
                radFile.Checked = False
                radAccess.Checked = True
            End If
        End Set
    End Property

    'Provides the newly created incidents name
    Friend Property IncName() As String
        Get
            IncName = txtIncName.Text
        End Get
        Set(ByVal Value As String)
            txtIncName.Text = Value
        End Set
    End Property

    'Provides the newly created incidents number
    Friend Property IncNumber() As String
        Get
            IncNumber = txtIncNumber.Text
        End Get
        Set(ByVal Value As String)
            txtIncNumber.Text = Value
        End Set
    End Property

    'Provides the newly created incidents unit id
    Friend Property IncUnitId() As String
        Get
            IncUnitId = txtIncUnitId.Text
        End Get
        Set(ByVal Value As String)
            txtIncUnitId.Text = Value
        End Set
    End Property

    'Provides the newly created incidents agency
    Friend Property IncAgency() As String
        Get
            IncAgency = txtAgency.Text
        End Get
        Set(ByVal Value As String)
            txtAgency.Text = Value
        End Set
    End Property

    'Provides the newly created incidents contact
    Friend Property IncContact() As String
        Get
            IncContact = txtContact.Text
        End Get
        Set(ByVal Value As String)
            txtContact.Text = Value
        End Set
    End Property

    'Provides the newly created incidents phone
    Friend Property IncPhone() As String
        Get
            IncPhone = txtPhone.Text
        End Get
        Set(ByVal Value As String)
            txtPhone.Text = Value
        End Set
    End Property

    'Provides the newly created incidents email
    Friend Property IncEmail() As String
        Get
            IncEmail = txtEmail.Text
        End Get
        Set(ByVal Value As String)
            txtEmail.Text = Value
        End Set
    End Property

    'Provides the newly created incidents comments
    Friend Property IncComments() As String
        Get
            IncComments = txtComments.Text
        End Get
        Set(ByVal Value As String)
            txtComments.Text = Value
        End Set
    End Property

    'Provides the newly created incidents magnetic declination
    Friend Property IncMagDec() As String
        Get
            ' Non-numeric text is reported as "0". For example, "abc" gives "0" and "-12.5" is
            ' returned unchanged.
            IncMagDec = CStr(IIf(IsNumeric(txtMagDec.Text), txtMagDec.Text, "0"))
        End Get
        Set(ByVal Value As String)
            txtMagDec.Text = Value
        End Set
    End Property

    'Provides the newly created incidents coordinate format
    Friend Property IncCoordFormat() As FIMTCoordinateFormat
        Get
            ' Throws when nothing is selected (index -1); cmdOK refuses to close in that state.
            Dim degObj As DegFormatObj = CType(cbxCoordFormat.Items(cbxCoordFormat.SelectedIndex), DegFormatObj)
            IncCoordFormat = degObj.DegFmt
        End Get
        Set(ByVal Value As FIMTCoordinateFormat)
            'takes coordinate enum and sets index
            cbxCoordFormat.SelectedIndex = Value
        End Set
    End Property

    'Provides the newly created incidents spatial reference
    Friend Property IncSpatRef() As ISpatialReference
        Get
            IncSpatRef = mpIncSpaRef
        End Get
        Set(ByVal Value As ISpatialReference)
            ' Err.Raise throws, so for Nothing the assignment below is never reached: the field
            ' keeps the unknown coordinate system and the caller gets error 10000.
            If Value Is Nothing Then
                mpIncSpaRef = New UnknownCoordinateSystemClass
                Err.Raise(10000, "IncSpatRef", "Can't set Spatial Reference to Nothing")
            End If
            mpIncSpaRef = Value
            SetSpatRefDesc()
        End Set
    End Property

    Friend WriteOnly Property IncMode() As FIMTINFOMODE
        Set(ByVal Value As FIMTINFOMODE)
            'initialize that the incident dialog hasn't been cancelled
            IncCancelled = False
            mMode = Value
            Select Case Value
                Case FIMTINFOMODE.FIMTINFOMODE_NEW
                    Me.Text = "New Incident"
                    ' Fills the dropdowns in both modes; each call adds the three format items and
                    ' the declination sites to the combos again.
                    LoadDropdowns()
                    'set the dialog to default values
                    txtMagDec.Text = "0"

                    'the incident will be stored in a personal geodatabase file created using the template
                    'or a person geodatabase chosen by the user
                    radAccess.Checked = True 'personal geodatabase
                    msGDBType = "mdb"        'object returned is a personal geodatabase
                    fraGDB.Enabled = True
                    txtIncGDB.Enabled = True
                    cmdProjection.Enabled = True
                    fraProjection.Enabled = True
                    radFile.Enabled = True
                    radAccess.Enabled = True
                    Label5.Text = "Required: New Personal Geodatabase file to hold incident data:"
                    ' Assigns the placeholder through the property so the label is updated; Load
                    ' may then replace it with the last saved projection.
                    IncSpatRef = New UnknownCoordinateSystemClass

                Case FIMTINFOMODE.FIMTINFOMODE_OPEN
                    Me.Text = "Incident Information"
                    LoadDropdowns()
                    ' Open mode locks the geodatabase and projection controls, and UpdateGdbName
                    ' only rewrites the path when called with override.
                    fraGDB.Enabled = False
                    txtIncGDB.Enabled = False
                    cmdProjection.Enabled = False
                    fraProjection.Enabled = False
                    radFile.Enabled = False
                    radAccess.Enabled = False
                    Label5.Text = "Incident data is stored in this Personal Geodatabase file:"
            End Select
        End Set
    End Property

    Friend WriteOnly Property MagneticDeclinationSites() As Collections.Specialized.ListDictionary
        Set(ByVal value As Collections.Specialized.ListDictionary)
            m_dctMagDecSites = value
        End Set
    End Property

    Friend Property IncCountry() As String
        Get
            ' Throws when no region is selected; the caller has to handle that.
            IncCountry = cbxDeclinationSites.SelectedItem.ToString
        End Get
        Set(ByVal Value As String)
            ' Items are row values compared with "=", which under Option Compare Text matches
            ' regardless of case. A value that is not found is logged, and the selection is left
            ' unchanged.
            For i As Short = 0 To cbxDeclinationSites.Items.Count - 1
                If cbxDeclinationSites.Items(i) = Value Then
                    cbxDeclinationSites.SelectedIndex = i
                    Exit Property
                End If
            Next i
            LogEntry("frmFIMTInfo.vb IncCountry.SET() - Value: " & Value & " not in cbxDeclinationSites Domain.", False)
        End Set
    End Property

    Friend Property IncGeodb() As String
        Get
            'returns the type of geodatabase to be created for incident, gdb and mdb
            IncGeodb = If(radAccess.Checked, "mdb", "gdb")
        End Get
        Set(ByVal Value As String)
            If Value = "mdb" Then
                radAccess.Checked = True
                radFile.Checked = False
            Else
                radAccess.Checked = False
                radFile.Checked = True
            End If
        End Set
    End Property
    Friend ReadOnly Property Cancelled() As Boolean
        Get
            Cancelled = IncCancelled
        End Get
    End Property

	''' <summary>
	''' In new mode, leaving any of the three identity fields rebuilds the geodatabase name from
	''' them and rewrites the path box, replacing any name typed there.
	''' </summary>
	Private Sub TextBox_LostFocus(sender As Object, e As EventArgs) Handles txtIncNumber.LostFocus, txtIncName.LostFocus, txtIncUnitId.LostFocus
		If mMode = FIMTINFOMODE.FIMTINFOMODE_NEW Then
			IncGDBName = GstopNaming.GetGdbFilename(Me.IncName, Me.IncUnitId, Me.IncNumber)
			UpdateGdbName()
		End If
	End Sub

	Private Sub GdbTextBox_LostFocus(sender As Object, e As EventArgs) Handles txtIncGDB.LostFocus
		If mMode = FIMTINFOMODE.FIMTINFOMODE_NEW Then
			Try
				' Splits a typed path into type, folder and name. For example, "C:\Data\Fire.gdb"
				' gives type "gdb", then "C:\Data\Fire", whose last backslash is at index 7, so
				' the path is "C:\Data" and the name is "Fire". Any input that cannot be parsed
				' makes the box revert to the stored values.
				Dim GDBPath As String = txtIncGDB.Text.Trim
				If GDBPath.ToLower.EndsWith(".mdb") Then
					IncGDBType = "mdb"
				ElseIf GDBPath.ToLower.EndsWith(".gdb") Then
					IncGDBType = "gdb"
				Else
					Throw New Exception
				End If
				GDBPath = GDBPath.Substring(0, GDBPath.Length - 4)
				Dim breakPoint As Integer = GDBPath.LastIndexOf("\", StringComparison.Ordinal)
				' A backslash before index 3 is rejected, so a file in a drive root such as
				' "C:\Fire.gdb" (index 2) reverts, as does input with no backslash (-1).
				If breakPoint < 3 Then Throw New Exception
				IncGDBPath = GDBPath.Substring(0, breakPoint)
				IncGDBName = GDBPath.Substring(breakPoint + 1)
			Catch ex As Exception
				UpdateGdbName()
			End Try
		End If
	End Sub


	''' <summary>
	''' Picks the folder the new incident geodatabase is written to; cancelling keeps the path.
	''' </summary>
	Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Try
			Dim pEnumGx As ESRI.ArcGIS.Catalog.IEnumGxObject = Nothing
			With dialog
				.ObjectFilter = New GxFilterBasicTypes
				.AllowMultiSelect = False
				.Title = "Incident Geodatabase Folder"
				.ButtonCaption = "Select"
			End With
			' The first selected catalog object's full name becomes the folder; a cancelled dialog
			' leaves the path unchanged.
			If dialog.DoModalOpen(0, pEnumGx) Then
				IncGDBPath = pEnumGx.Next().FullName
				UpdateGdbName()
			End If
		Catch ex As Exception
			LogError(ex.ToString)
		End Try
	End Sub
	''' <summary>
	''' Writes folder\name.type from the stored fields, for example "C:\Data\Fire.gdb". Outside new
	''' mode it does nothing unless override is True.
	''' </summary>
	Public Sub UpdateGdbName(Optional ByVal [override] As Boolean = False)
		If mMode = FIMTINFOMODE.FIMTINFOMODE_NEW OrElse [override] Then
			Me.txtIncGDB.Text = String.Format("{0}\{1}.{2}", Me.IncGDBPath, Me.IncGDBName, Me.IncGDBType)
		End If
	End Sub
End Class
