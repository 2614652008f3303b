' Runs the fire incident mapping extension inside ArcMap. On startup it finds its Data folder
' beside the add-in assembly and checks for the layer files, the template database and the shape
' template folder, which sets the extension's enabled or disabled state. It tracks the active
' incident workspace and exposes that incident's properties through IIncidentInfo; GetFIMTInfoProp
' loads them and SetFIMTInfoProp saves them. Assigning IncidentWorkspace runs GetIncidentInfo,
' which reads the properties, rebuilds the layer and field dictionaries from the FIMT_LayerInfo
' and FIMT_FieldNames tables, matches each entry to a focus-map layer and takes the spatial
' reference from the first match. Document, active view and editor events redo that matching when
' the map changes, run the switch-incident command when the active incident's workspace is gone,
' and set Fireline snapping while editing; Option Compare Text makes string = comparisons and
' Select Case here case-insensitive.
Option Compare Text
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.GeoDatabaseDistributed
Imports ESRI.ArcGIS.Framework
Imports System.Collections.Specialized
Imports System.IO
Imports System.Reflection

Partial Public Class FimtExtension
    Inherits ESRI.ArcGIS.Desktop.AddIns.Extension
    Implements IIncidentInfo
    Implements IExtensionLogger

    ''' <summary>
    ''' Application handle stored at startup; UpdateMXDoc and FindFCLayer reach the current document
    ''' through it.
    ''' </summary>
    Private mMXApp As IMxApplication
    ''' <summary>
    ''' Current map document, refreshed by UpdateMXDoc on startup, on open and on new document;
    ''' OnActiveViewChanged and the close handler read it.
    ''' </summary>
    Private m_pMxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
    Private m_pDocEvents As ESRI.ArcGIS.ArcMapUI.IDocumentEvents_Event
    ''' <summary>
    ''' Because it is declared WithEvents, each assignment in OnActiveViewChanged detaches the
    ''' Handles methods below from the previous map or page layout and attaches them to the new one.
    ''' </summary>
    Private WithEvents m_pActiveViewEvents As IActiveViewEvents_Event
    ''' <summary>
    ''' Editor reference set in OnStartup; the snapping routines cast it to ISnapEnvironment,
    ''' IEditLayers and IEditor.
    ''' </summary>
    Private WithEvents mEditor As Editor
    ''' <summary>
    ''' Enabled only when startup finds every source file; a startup exception forces it to
    ''' disabled.
    ''' </summary>
    Private mConfigState As ESRI.ArcGIS.esriSystem.esriExtensionState
    'Interface Variables
    Private mIncidentName As String
    ''' <summary>
    ''' These in-memory copies back the IIncidentInfo properties: GetIncidentInfo fills them from
    ''' the workspace, the setters change them and then persist through SaveIncidentProp, and
    ''' ClearIncidentInfo resets them.
    ''' </summary>
    Private mIncidentNumber As String
    Private mIncidentUnitId As String
    Private mIncidentAgency As String
    Private mIncidentContact As String
    Private mIncidentPhone As String
    Private mIncidentEmail As String
    Private mIncidentComments As String
    ''' <summary>
    ''' Saved in the workspace as the enum's numeric text; reads fall back to decimal degrees when
    ''' the stored text is not numeric.
    ''' </summary>
    Private mCoordinateFormat As FIMTCoordinateFormat
    ''' <summary>
    ''' Reads fall back to 0 when the stored text is blank or not numeric.
    ''' </summary>
    Private mMagneticDeclination As Double
    Private mIncidentCountry As String
    Private mIncidentWrkspcType As String
    ''' <summary>
    ''' Active incident geodatabase; Nothing means no incident is open, and most routines below
    ''' return early or skip work in that case.
    ''' </summary>
    Private mIncidentWorkspace As IWorkspace
    ''' <summary>
    ''' Set by GetIncidentInfo from the first FIMT layer that resolves in the focus map.
    ''' </summary>
    Private mIncidentSpatialRef As ISpatialReference
    ''' <summary>
    ''' Keyed by the LayerKey column of FIMT_LayerInfo; ClearFIMTLayers keeps the entries and only
    ''' drops their resolved layer references.
    ''' </summary>
    Private mdctFIMTLayers As Dictionary(Of String, clsFIMTLayerInfo)
    ''' <summary>
    ''' Keyed by GDBFieldName from FIMT_FieldNames, with clsFIMTFieldInfo values.
    ''' </summary>
    Private mdctFIMTFields As ListDictionary

    ''' <summary>
    ''' Set when the object is constructed, before OnStartup runs; TryCast leaves it Nothing if the
    ''' editor object does not expose IEditEvents_Event.
    ''' </summary>
    Private ReadOnly m_editorEvent As IEditEvents_Event = TryCast(GetEditor(), IEditEvents_Event)

    ''' <summary>
    ''' Construction does no work of its own; field initializers such as m_editorEvent run before
    ''' this body, and all setup happens in OnStartup.
    ''' </summary>
    Sub New()
        Try
        Catch ex As Exception
            MsgBox("FIMTExtension.MyBase.New() Error: " & ex.ToString, MsgBoxStyle.Exclamation, "Extension New")
        End Try
    End Sub

    Protected Overrides Sub OnStartup()
        Try
            mMXApp = My.ArcMap.ThisApplication
            Dim pAss As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            ' ResourceFolder must be set before CheckForFIMTSource, which appends names to it. For
            ' an assembly in X:\Addin the result is X:\Addin\Data\; TrimEnd keeps a single
            ' separator, and the trailing backslash lets later code add file names directly.
            ResourceFolder = System.IO.Path.GetDirectoryName(pAss.Location).TrimEnd(CType("\", Char)) & "\Data\"
            EnsureFimtStyles()
            ' The log lives in the user temp folder; GetTempPath already ends with a separator, so
            ' the file name is appended as is.
            m_pLog = New clsFIMTLoggerNET(System.IO.Path.GetTempPath & "FIMTExtensionLog.txt", pAss.GetName())
            mEditor = CType(GetEditor(), Editor)
            SetupEditorEvents()
            m_pLog.WriteLogEntry("IExtension Startup()")
            'Turn on FIMT Extension only if all necessary file exist
            If CheckForFIMTSource() = False Then
                m_pLog.WriteLogEntry("Can not find FIMT source files in FIMT Application folder: " & ResourceFolder)
                ' A disabled state is recorded, but startup goes on, so the document reference and
                ' document events are still set up.
                mConfigState = esriExtensionState.esriESDisabled
            Else
                mConfigState = esriExtensionState.esriESEnabled
            End If
            m_pLog.ExtensionEnabled = mConfigState
            ' The document reference is refreshed before document events are subscribed, so the
            ' handlers start with the current document.
            UpdateMXDoc()
            SetUpDocumentEvents()
        Catch ex As Exception
            mConfigState = esriExtensionState.esriESDisabled
            m_pLog.WriteLogEntry(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Checks in order the eleven .lyr files under Data\Layers, FIMT_Template.mdb and the
    ''' ShapeTemplates folder, and returns False at the first missing item. If an exception occurs
    ''' it is logged and the function ends without a Return, which yields the Boolean default False.
    ''' </summary>
    Private Function CheckForFIMTSource() As Boolean
        Try
            Dim FimtFilesList() As String = { _
                "AssignmentBreak.lyr", _
                "BWFireLine.lyr", _
                "BWFirePerimeter.lyr", _
                "BWFirePoint.lyr", _
                "BWFirePolygon.lyr", _
                "BWPerimeterSector.lyr", _
                "FireLine.lyr", _
                "FirePerimeter.lyr", _
                "FirePoint.lyr", _
                "FirePolygon.lyr", _
                "PerimeterSector.lyr"}

            ' Any stops at the first missing layer file, so FileExists logs only that one file and
            ' skips the rest of the list.
            If FimtFilesList.Any(Function(s) FileExists(ResourceFolder & "Layers\" & s) = False) Then
                Return False
            End If
            If FileExists(ResourceFolder & "FIMT_Template.mdb") = False Then
                Return False
            End If
            Dim ShapeTemplateFolder As String = ResourceFolder & "ShapeTemplates\"
            If IO.Directory.Exists(ShapeTemplateFolder) = False Then
                m_pLog.WriteLogEntry("CheckForFIMTSource - Missing Directory:" & ShapeTemplateFolder)
                Return False
            End If
            'THIS IS THE SIGNAL THAT ALL THESE SOURCE FILES ARE IN THEIR PLACE
            Return True
        Catch ex As Exception
            m_pLog.WriteLogEntry(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Logging each missing file as a side effect leaves a record of what startup could not find.
    ''' </summary>
    Private Function FileExists(ByVal filename As String) As Boolean
        If Not System.IO.File.Exists(filename) Then
            m_pLog.WriteLogEntry("CheckForFIMTSource - Missing File:" & filename)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Only document events are detached here.
    ''' </summary>
    Protected Overrides Sub OnShutdown()
        RemoveDocumentEvents()
    End Sub

    Private ReadOnly Property EditorEvents() As IEditEvents_Event
        Get
            Return m_editorEvent
        End Get
    End Property

    ''' <summary>
    ''' Runs each time an edit session starts; snapping changes only when an incident is open and
    ''' the current edit layer is Fireline.
    ''' </summary>
    Private Sub mEditor_OnStartEditing()
        Try
            m_pLog.WriteLogEntry("mEditor_OnStartEditing")
            SetUpSnappingEnvironment()
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the item added event of the editor
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub mEditor_OnAddItem()
        Try
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the current layer changed event of the editor
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub mEditor_OnCurrentLayerChanged()
        ' Snapping is reconfigured only during an active edit session, so changing the target
        ' layer outside editing leaves snapping alone.
        Try
            Dim pEditor As IEditor = mEditor
            m_pLog.WriteLogEntry("mEditor_OnCurrentLayerChanged")
            If pEditor.EditState = ESRI.ArcGIS.Editor.esriEditState.esriStateEditing Then
                SetUpSnappingEnvironment()
            End If
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Setup the snapping environment for the FIMT layers
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetUpSnappingEnvironment()
        ' Rebuilds snapping only for the Fireline edit layer. It clears the existing agents, adds
        ' a feature snap agent on that layer's own feature class and an anchor snap agent, then
        ' refreshes the snapping window so it lists them. Any other current layer leaves the
        ' existing snap agents as they are.
        Try
            ' With no incident open, snapping is not touched.
            If mIncidentWorkspace Is Nothing Then
                Exit Sub
            End If


            'initialize the editor, editlayers and snapping environment
            Dim pSnapenv As ISnapEnvironment = CType(mEditor, ISnapEnvironment)
            Dim pEditLayers As IEditLayers = CType(mEditor, IEditLayers)
            Dim pSnapAgent As ISnapAgent
            Dim pSnapAgent1 As IFeatureSnapAgent
            Dim pSnappingWindow As ISnappingWindow
            Dim pEditor As IEditor
            Dim pEditorID As UID
            Dim fireLineName As String = "Fireline"

            ' No current edit layer means there is nothing to snap against.
            If pEditLayers.CurrentLayer Is Nothing Then
                Exit Sub
            End If

            pEditorID = New UID()
            ' Both UCase and Option Compare Text make this case-insensitive, so a layer named
            ' FIRELINE or fireline also matches.
            If UCase(pEditLayers.CurrentLayer.Name) = UCase(fireLineName) Then
                ' Clearing first keeps agents from earlier calls from piling up each time the
                ' layer is reselected or editing restarts.
                pSnapenv.ClearSnapAgents()
                'snap to line features
                pSnapAgent1 = New FeatureSnapClass()
                pSnapAgent1.FeatureClass = pEditLayers.CurrentLayer.FeatureClass
                ' Hit types are bit flags, so Or combines them and the agent snaps to both
                ' vertices and endpoints of the layer's features.
                pSnapAgent1.HitType = esriGeometryHitPartType.esriGeometryPartVertex Or esriGeometryHitPartType.esriGeometryPartEndpoint
                pSnapenv.AddSnapAgent(pSnapAgent1)

                ' Snap to anchor points
                pSnapAgent = CType(CreateObject("esriEditor.AnchorSnap"), ISnapAgent)
                pSnapenv.AddSnapAgent(pSnapAgent)

                pEditor = mEditor
                pEditorID.Value = "esriEditor.SnappingWindow"
                ' FindExtension gives Nothing when no snapping window extension is loaded, hence
                ' the check before refreshing.
                pSnappingWindow = CType(pEditor.FindExtension(pEditorID), ISnappingWindow)

                If Not pSnappingWindow Is Nothing Then
                    pSnappingWindow.RefreshContents()
                End If
            Else
                Exit Sub
            End If

        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the document reference first because the active view subscription and incident
    ''' activation work on the newly opened document. It then subscribes to active view events and
    ''' tries to activate an incident from the document's workspaces.
    ''' </summary>
    Private Sub OnOpenDocument()
        'Here we need to set up the document events for COM docevents
        Try
            UpdateMXDoc()
            If Not m_pMxDocument Is Nothing Then
                Dim pDoc As ESRI.ArcGIS.Framework.IDocument = CType(m_pMxDocument, IDocument)
                '020611 adding type name to log file.
                m_pLog.WriteLogEntry("OnOpenDocument() - " & pDoc.Title)
            Else
                m_pLog.WriteLogEntry("OnOpenDocument() - m_pMxDocument is NOTHING")
            End If
            SetUpActiveViewEvents()
            ActivateFirstFimtIncident()
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Only the first FIMT workspace found in the document is considered: it is either activated,
    ''' or the user is told it is not in the active data frame, and both paths end the loop. Nothing
    ''' happens when the document has no FIMT workspace or GetDocWorkspaces returns Nothing.
    ''' </summary>
    Private Sub ActivateFirstFimtIncident()
        Try
            Dim pWorkspace As IWorkspace
            Dim pDocWorkspaces As ISet = GetDocWorkspaces(My.ArcMap.Document)
            Dim lIndex As Integer
            Dim strProposedIncName As String
            If pDocWorkspaces Is Nothing Then
                Exit Sub
            End If
            pDocWorkspaces.Reset()

            For lIndex = 0 To pDocWorkspaces.Count - 1
                pWorkspace = CType(pDocWorkspaces.Next(), IWorkspace)
                If IsWorkspaceFIMT(pWorkspace) Then
                    ' Composite key of name, unit id and number joined by "::"; for name A, unit B
                    ' and number C it is "A::B::C", and it must equal a layer name in the focus
                    ' map.
                    strProposedIncName = GetFIMTInfoProp(pWorkspace, "INCIDENT_NAME") & "::" & GetFIMTInfoProp(pWorkspace, "INCIDENT_UNIT_ID") & "::" & GetFIMTInfoProp(pWorkspace, "INCIDENT_NUMBER")

                    'Make sure that the incident workspace that we are doing is in the focus map

                    Dim pUID As UID
                    pUID = New UID
                    ' The UID limits the enumeration to one layer type; the True argument makes
                    ' Layers recurse into nested layers.
                    pUID.Value = "{EDAD6644-1810-11D1-86AE-0000F8751720}"
                    Dim pEnumLayer As IEnumLayer = My.ArcMap.Document.FocusMap.Layers(pUID, True)
                    pEnumLayer.Reset()
                    Dim pLayer As ILayer = pEnumLayer.Next
                    Dim lFoundLayer As Boolean
                    While Not pLayer Is Nothing
                        ' The match is case-insensitive under Option Compare Text; the loop keeps
                        ' reading all layers even after a match.
                        If pLayer.Name = strProposedIncName Then
                            lFoundLayer = True
                        End If
                        pLayer = pEnumLayer.Next
                    End While
                    pLayer = Nothing
                    ' Without a matching layer the incident is not activated and no other
                    ' workspace is tried.
                    If Not lFoundLayer Then
                        MsgBox("The selected Incident Workspace is not in the Active Data Frame." & vbNewLine & "Activate the dataframe that has the selected Incident Workspace or" & vbNewLine & "Open the Incident Workspace in the Active Data Frame")
                        Exit Sub
                    End If

                    Dim pMouse As IMouseCursor
                    pMouse = New MouseCursor
                    ' Changes the mouse cursor while the incident is activated.
                    pMouse.SetCursor(2)
                    SetMXStatusMsg("Opening incident " & strProposedIncName & "...")
                    'The following may be a problem trying to activate a fimt incident version 10 workspace... This needs to be checked out.
                    ActivateFIMTIncident(pWorkspace, My.ArcMap.Application)
                    SetMXStatusMsg("The active incident is now " & strProposedIncName & "...")
                    Exit For
                End If
            Next lIndex

            ' Drops the reference to the workspace set once the loop is done.
            pDocWorkspaces = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Only logs the title; incident state is not touched here, and OnNewDocument is the handler
    ''' that clears it.
    ''' </summary>
    Private Sub OnCloseDocument()
        Try
            If Not m_pMxDocument Is Nothing Then
                Dim pDoc As ESRI.ArcGIS.Framework.IDocument = CType(m_pMxDocument, IDocument)
                '020611 adding type name to log file.
                m_pLog.WriteLogEntry("OnCloseDocument() - " & pDoc.Title)
            Else
                m_pLog.WriteLogEntry("OnCloseDocument() - m_pMxDocument is NOTHING")
            End If
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A new document has no incident, so the workspace reference is dropped and ClearIncidentInfo
    ''' resets the properties and the cached references in both dictionaries.
    ''' </summary>
    Private Sub OnNewDocument()
        Try
            UpdateMXDoc()
            If Not m_pMxDocument Is Nothing Then
                Dim pDoc As ESRI.ArcGIS.Framework.IDocument = CType(m_pMxDocument, IDocument)
                '020611 adding type name to log file.
                m_pLog.WriteLogEntry("OnNewDocument() - " & pDoc.Title)
            Else
                m_pLog.WriteLogEntry("OnNewDocument() - m_pMxDocument is NOTHING")
            End If
            ' Cleared first so routines that check mIncidentWorkspace treat the session as having
            ' no incident.
            mIncidentWorkspace = Nothing
            ClearIncidentInfo()
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Repoints m_pActiveViewEvents at the new view's event source, testing for a map view before a
    ''' page layout, so the Handles methods below follow the new source. When an incident is open,
    ''' layers and spatial reference are matched again against the focus map. m_pMxDocument must
    ''' already be set by UpdateMXDoc; otherwise the resulting exception is logged.
    ''' </summary>
    Private Sub OnActiveViewChanged()
        Try
            'here we get either the Map's active view events or the PageLayout events
            Dim pActiveView As IActiveView = m_pMxDocument.ActiveView
            If TypeOf pActiveView Is IMap Then
                Dim pMap As IMap = pActiveView.FocusMap
                m_pActiveViewEvents = CType(pMap, IActiveViewEvents_Event)
                m_pLog.WriteLogEntry("Active View is IMAP and FocusMap is: " & pActiveView.FocusMap.Name)
                If Not mIncidentWorkspace Is Nothing Then
                    FindFIMTLayers()
                    FindSpatialReference()
                End If
            ElseIf TypeOf pActiveView Is IPageLayout Then
                Dim pPageLayout As IPageLayout = m_pMxDocument.PageLayout
                m_pActiveViewEvents = CType(pPageLayout, IActiveViewEvents_Event)
                m_pLog.WriteLogEntry("Active View is IPageLayeout and FocusMap is: " & pActiveView.FocusMap.Name)
                If Not mIncidentWorkspace Is Nothing Then
                    FindFIMTLayers()
                    FindSpatialReference()
                End If
            Else
                m_pLog.WriteLogEntry("OnActiveViewChanged: TypeOf Active view is NOT IMAP and NOT IPageLayOut")
            End If
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Keeps m_pMxDocument in step with the application's current document, and sets it to Nothing
    ''' when the application handle is missing.
    ''' </summary>
    Private Sub UpdateMXDoc()
        Try
            Dim pApp As IApplication = CType(mMXApp, IApplication)
            If pApp Is Nothing Then
                m_pLog.WriteLogEntry("UpdateMXDoc - pApp is NOTHING")
                m_pMxDocument = Nothing
                Exit Sub
            Else
                m_pMxDocument = My.ArcMap.Document
                If Not m_pMxDocument Is Nothing Then
                    m_pLog.WriteLogEntry("UpdateMXDoc - IApplication.Document: " & pApp.Document.Title)
                Else
                    m_pLog.WriteLogEntry("UpdateMXDoc - m_pMxDocument is NOTHING")
                End If
            End If
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes to the log whether an active view event source is held; the reference itself is left
    ''' in place.
    ''' </summary>
    Public Sub RemoveActiveViewEvents()
        Try
            If Not m_pActiveViewEvents Is Nothing Then
                m_pLog.WriteLogEntry("RemoveActiveViewEvents - ActiveViewEvents IsNot Nothing")
            Else
                m_pLog.WriteLogEntry("RemoveActiveViewEvents - m_pActiveViewEvents = NOTHING")
            End If
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' An added layer may belong to the incident, so references and spatial reference are matched
    ''' again. There is no workspace check here: FindFIMTLayers only logs when no incident is open,
    ''' and FindSpatialReference then returns Nothing.
    ''' </summary>
    Private Sub OnActiveViewEventsItemAdded(ByVal Item As Object) Handles m_pActiveViewEvents.ItemAdded
        'Need to check if this is a FIMT map or page layout
        Try
            m_pLog.WriteLogEntry("OnActiveviewEventsItemAdded")
            FindFIMTLayers()
            FindSpatialReference()
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' After a layer is removed, references are matched again. If no document workspace still
    ''' carries the active incident's key, the switch-incident command runs as though its button had
    ''' been clicked.
    ''' </summary>
    Private Sub OnActiveViewEventsItemDeleted(ByVal Item As Object) Handles m_pActiveViewEvents.ItemDeleted
        '02301 moved from document events
        Try
            m_pLog.WriteLogEntry("IExtension: ActiveView_ItemDeleted()")
            FindFIMTLayers()
            FindSpatialReference()
            If ActiveWorkspaceMissing() = True Then
                Dim pCmdSwitch As New cmdSwitchIncident
                pCmdSwitch.OnClick()
            End If

        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when a FIMT workspace is active and none of the document's FIMT workspaces
    ''' has the same name::unit::number key. It returns False when GetFIMTWorkspace gives Nothing or
    ''' the document has no workspace set, so those cases never start a switch. For example, active
    ''' key A::B::C against document keys A::B::D and E::F::G gives True.
    ''' </summary>
    Private Function ActiveWorkspaceMissing() As Boolean
        Dim pWorkspace As IWorkspace
        Dim pMxDoc As IMxDocument = My.ArcMap.Document
        pWorkspace = GetFIMTWorkspace()
        If pWorkspace Is Nothing Then
            Return False
        End If
        Dim prevJobNum As String = GetFIMTInfoProp(pWorkspace, "INCIDENT_NAME") & "::" & GetFIMTInfoProp(pWorkspace, "INCIDENT_UNIT_ID") & "::" & GetFIMTInfoProp(pWorkspace, "INCIDENT_NUMBER")
        Dim jobNum As String

        Dim pDocWorkspaces As ISet = GetDocWorkspaces(pMxDoc)
        Dim lIndex As Integer
        If pDocWorkspaces Is Nothing Then
            Return False
        End If

        pDocWorkspaces.Reset()

        For lIndex = 0 To pDocWorkspaces.Count - 1
            pWorkspace = CType(pDocWorkspaces.Next(), IWorkspace)
            If IsWorkspaceFIMT(pWorkspace) Then
                jobNum = GetFIMTInfoProp(pWorkspace, "INCIDENT_NAME") & "::" & GetFIMTInfoProp(pWorkspace, "INCIDENT_UNIT_ID") & "::" & GetFIMTInfoProp(pWorkspace, "INCIDENT_NUMBER")
                ' Case-insensitive under Option Compare Text; the first matching workspace ends
                ' the search.
                If jobNum = prevJobNum Then
                    Return False
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns at once when no incident is open, so focus map changes without an incident do
    ''' nothing.
    ''' </summary>
    Private Sub OnActiveViewEventsFocusMapChanged() Handles m_pActiveViewEvents.FocusMapChanged
        '02301 moved this from document events
        Try
            If mIncidentWorkspace Is Nothing Then Exit Sub
            m_pLog.WriteLogEntry("IExtension: ActiveView_FocusMapChanged")
            If Not mIncidentWorkspace Is Nothing Then
                FindFIMTLayers()
                FindSpatialReference()
            End If
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The IExtensionLogger members forward to the logger created in OnStartup, so other components
    ''' write to the same temp-folder log file.
    ''' </summary>
    Private Sub IExtensionLogger_LogError(ByVal sProgramName As String, ByVal sError As String) Implements IExtensionLogger.LogError
        m_pLog.HandleErrorNET(sProgramName, sError)
    End Sub

    Private Sub IExtensionLogger_LogEntry(ByVal sLogEntry As String, Optional ByVal bShowLog As Boolean = False) Implements IExtensionLogger.LogEntry
        m_pLog.WriteLogEntry(sLogEntry, bShowLog)
    End Sub

    Private Function IExtensionLogger_ErrorPath() As String Implements IExtensionLogger.ErrorPath
        Return m_pLog.GetLogPath
    End Function

    ''' <summary>
    ''' Each IIncidentInfo getter returns the cached field. Each setter updates the field first and
    ''' then persists it under a fixed property name through SaveIncidentProp, so the in-memory
    ''' value changes even when no workspace is open or the write fails.
    ''' </summary>
    Private Property IIncidentInfo_IncidentName() As String Implements IIncidentInfo.IncidentName
        Get
            On Error Resume Next
            Return mIncidentName
        End Get
        Set(ByVal Value As String)
            Try
                mIncidentName = Value
                SaveIncidentProp("INCIDENT_NAME", Value)
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    Private Property IIncidentInfo_IncidentNumber() As String Implements IIncidentInfo.IncidentNumber
        Get
            On Error Resume Next
            Return mIncidentNumber
        End Get
        Set(ByVal Value As String)
            Try
                mIncidentNumber = Value
                SaveIncidentProp("INCIDENT_NUMBER", Value)
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    Private Property IIncidentInfo_IncidentUnitId() As String Implements IIncidentInfo.IncidentUnitId
        Get
            On Error Resume Next
            Return mIncidentUnitId
        End Get
        Set(ByVal Value As String)
            Try
                mIncidentUnitId = Value
                SaveIncidentProp("INCIDENT_UNIT_ID", Value)
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    Private Property IIncidentInfo_IncidentAgency() As String Implements IIncidentInfo.IncidentAgency
        Get
            On Error Resume Next
            Return mIncidentAgency
        End Get
        Set(ByVal Value As String)
            Try
                mIncidentAgency = Value
                SaveIncidentProp("AGENCY", Value)
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    Private Property IIncidentInfo_IncidentContact() As String Implements IIncidentInfo.IncidentContact
        Get
            On Error Resume Next
            Return mIncidentContact
        End Get
        Set(ByVal Value As String)
            Try
                mIncidentContact = Value
                SaveIncidentProp("CONTACT", Value)
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    Private Property IIncidentInfo_IncidentPhone() As String Implements IIncidentInfo.IncidentPhone
        Get
            On Error Resume Next
            Return mIncidentPhone
        End Get
        Set(ByVal Value As String)
            Try
                mIncidentPhone = Value
                SaveIncidentProp("PHONE", Value)
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    Private Property IIncidentInfo_IncidentEmail() As String Implements IIncidentInfo.IncidentEmail
        Get
            On Error Resume Next
            Return mIncidentEmail
        End Get
        Set(ByVal Value As String)
            Try
                mIncidentEmail = Value
                SaveIncidentProp("EMAIL", Value)
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    Private Property IIncidentInfo_IncidentComments() As String Implements IIncidentInfo.IncidentComments
        Get
            On Error Resume Next
            Return mIncidentComments
        End Get
        Set(ByVal Value As String)
            Try
                mIncidentComments = Value
                SaveIncidentProp("COMMENTS", Value)
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    Private Property IIncidentInfo_MagneticDeclination() As Double Implements IIncidentInfo.MagneticDeclination
        Get
            On Error Resume Next
            Return mMagneticDeclination
        End Get
        Set(ByVal Value As Double)
            Try
                mMagneticDeclination = Value
                ' CStr follows the current culture, so 12.5 is stored as "12.5" or "12,5";
                ' GetIncidentInfo reads it back with IsNumeric and CDbl, which also follow the
                ' culture.
                SaveIncidentProp("MAGNETIC_DECLINATION", CStr(Value))
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    Private Property IIncidentInfo_IncidentCountry() As String Implements IIncidentInfo.IncidentCountry
        Get
            On Error Resume Next
            Return mIncidentCountry
        End Get
        Set(ByVal Value As String)
            Try
                mIncidentCountry = Value
                SaveIncidentProp("INCIDENT_COUNTRY", Value)
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    Private Property IIncidentInfo_CoordinateFormat() As FIMTCoordinateFormat Implements IIncidentInfo.CoordinateFormat
        Get
            On Error Resume Next
            Return mCoordinateFormat
        End Get
        Set(ByVal Value As FIMTCoordinateFormat)
            Try
                mCoordinateFormat = Value
                ' CStr on an enum writes its numeric value, which is the form GetIncidentInfo's
                ' IsNumeric test expects when reading it back.
                SaveIncidentProp("COORDINATE_FORMAT", CStr(Value))
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The key is CStr of the enum, that is its numeric value as text, so it must exactly match a
    ''' LayerKey string read from FIMT_LayerInfo. Unknown keys give Nothing.
    ''' </summary>
    Private Property IIncidentInfo_Layer(ByVal elayer As FIMTLayers) As IFeatureLayer Implements IIncidentInfo.IncidentLayer
        Get
            On Error Resume Next
            If mdctFIMTLayers.ContainsKey(CStr(elayer)) Then
                Return mdctFIMTLayers(CStr(elayer)).CurrentLayer
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As IFeatureLayer)
            Try
                If mdctFIMTLayers Is Nothing Then
                    mdctFIMTLayers = New Dictionary(Of String, clsFIMTLayerInfo)
                End If
                ' The setter only replaces the resolved layer of an existing entry; it never adds
                ' entries, so a dictionary created just above stays empty.
                If mdctFIMTLayers.ContainsKey(CStr(elayer)) Then
                    mdctFIMTLayers(CStr(elayer)).CurrentLayer = Value
                End If
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    Private Property IIncidentInfo_IncidentWrkspcType() As String Implements IIncidentInfo.IncidentWrkspcType
        Get
            On Error Resume Next
            Return mIncidentWrkspcType
        End Get
        Set(ByVal Value As String)
            Try
                mIncidentWrkspcType = Value
                ' Stored in the workspace under PGDB_TYPE.
                SaveIncidentProp("PGDB_TYPE", Value)
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Assigning a workspace runs GetIncidentInfo, which reloads every incident property, rebuilds
    ''' both dictionaries and resolves layers. Assigning Nothing makes GetIncidentInfo raise and log
    ''' an error, and the other fields keep their previously loaded values.
    ''' </summary>
    Private Property IIncidentInfo_IncidentWorkspace() As IWorkspace Implements IIncidentInfo.IncidentWorkspace
        Get
            On Error Resume Next
            Return mIncidentWorkspace
        End Get
        Set(ByVal Value As IWorkspace)
            Try
                mIncidentWorkspace = Value
                GetIncidentInfo()
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The field is stored before the comparison, so it keeps the value even if updating the focus
    ''' map fails. The focus map's spatial reference is replaced only when it differs. A Nothing
    ''' value fails at Equals; the error is logged and the map is left unchanged.
    ''' </summary>
    Private Property IIncidentInfo_IncidentSpatialRef() As ISpatialReference Implements IIncidentInfo.IncidentSpatialRef
        Get
            On Error Resume Next
            Return mIncidentSpatialRef
        End Get
        Set(ByVal Value As ISpatialReference)
            Try
                mIncidentSpatialRef = Value
                If Not Value.Equals(My.ArcMap.Document.FocusMap.SpatialReference) Then
                    My.ArcMap.Document.FocusMap.SpatialReference = Value
                End If
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The getter and setter hand over the dictionary reference itself, so callers that change it
    ''' change the extension's own entries. Setting it does not resolve layers again.
    ''' </summary>
    Public Property LayerDict() As Dictionary(Of String, clsFIMTLayerInfo) Implements IIncidentInfo.LayerDict
        Get
            On Error Resume Next
            Return mdctFIMTLayers
        End Get
        Set(ByVal Value As Dictionary(Of String, clsFIMTLayerInfo))
            Try
                mdctFIMTLayers = Value
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The ListDictionary reference is shared in the same way; replacing it does not reload
    ''' domains.
    ''' </summary>
    Public Property FieldDict() As ListDictionary Implements IIncidentInfo.FieldDict
        Get
            On Error Resume Next
            Return mdctFIMTFields
        End Get
        Set(ByVal Value As ListDictionary)
            Try
                mdctFIMTFields = Value
            Catch ex As Exception
                m_pLog.HandleErrorNET("Extension", ex.ToString)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Persists only when an incident workspace is open; otherwise the call does nothing. When
    ''' SetFIMTInfoProp returns False, a blocking message names the property; exceptions are only
    ''' logged.
    ''' </summary>
    Private Sub SaveIncidentProp(ByRef PropertyName As String, ByRef Value As String)
        Try
            If Not mIncidentWorkspace Is Nothing Then
                If Not SetFIMTInfoProp(mIncidentWorkspace, PropertyName, Value) Then
                    MsgBox("The Fire Incident Mapping Tool could not write the " & vbNewLine _
                    & "value for """ & PropertyName & """ to the incident database." & vbNewLine & vbNewLine _
                    & "Your database may be corrupted.", MsgBoxStyle.Critical, "Fire Incident Mapping Tool(.net)")
                End If
            End If
        Catch ex As Exception
            m_pLog.WriteLogEntry(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: properties are read first, then PopulateLayerDict fills the entries that
    ''' FindFIMTLayers resolves, and FindSpatialReference can only find a reference through layers
    ''' that have already been resolved.
    ''' </summary>
    Private Sub GetIncidentInfo()

        Dim strDefault As String
        Dim eCoordinateFormat As FIMTCoordinateFormat

        Try
            eCoordinateFormat = FIMTCoordinateFormat.FIMTDecimalDegrees
            If Not mIncidentWorkspace Is Nothing Then
                m_pLog.WriteLogEntry("GetIncidentInfo - Workspace: " & mIncidentWorkspace.PathName)
            Else
                m_pLog.WriteLogEntry("GetIncidentInfo - Workspace Is Nothing. ")
                ' Raising jumps straight to the Catch, so nothing below runs when no workspace is
                ' set.
                Err.Raise(10000, "FIMTExtension.GetIncidentInfo()", "mIncidentWorkspace is Nothing")
            End If

            'assign values from the database to the local variables
            mIncidentName = GetFIMTInfoProp(mIncidentWorkspace, "INCIDENT_NAME")
            mIncidentNumber = GetFIMTInfoProp(mIncidentWorkspace, "INCIDENT_NUMBER")
            mIncidentUnitId = GetFIMTInfoProp(mIncidentWorkspace, "INCIDENT_UNIT_ID")
            strDefault = GetFIMTInfoProp(mIncidentWorkspace, "AGENCY")
            ' Blank or all-space text becomes an empty string, for example "   " gives ""; text
            ' that is not blank keeps its surrounding spaces.
            If Len(Trim(strDefault)) = 0 Then
                strDefault = ""
            End If
            mIncidentAgency = strDefault
            strDefault = GetFIMTInfoProp(mIncidentWorkspace, "CONTACT")
            If Len(Trim(strDefault)) = 0 Then
                strDefault = ""
            End If
            mIncidentContact = strDefault
            strDefault = GetFIMTInfoProp(mIncidentWorkspace, "PHONE")
            If Len(Trim(strDefault)) = 0 Then
                strDefault = ""
            End If
            mIncidentPhone = strDefault
            strDefault = GetFIMTInfoProp(mIncidentWorkspace, "EMAIL")
            If Len(Trim(strDefault)) = 0 Then
                strDefault = ""
            End If
            mIncidentEmail = strDefault

            strDefault = GetFIMTInfoProp(mIncidentWorkspace, "COMMENTS")
            If Len(Trim(strDefault)) = 0 Then
                strDefault = ""
            End If
            mIncidentComments = strDefault

            strDefault = GetFIMTInfoProp(mIncidentWorkspace, "COORDINATE_FORMAT")
            ' IIf evaluates both branches. Numeric text such as "2" converts to the enum member
            ' with value 2, while blank or non-numeric text falls back to decimal degrees.
            mCoordinateFormat = CType(IIf(IsNumeric(strDefault), strDefault, eCoordinateFormat), FIMTCoordinateFormat)
            strDefault = GetFIMTInfoProp(mIncidentWorkspace, "MAGNETIC_DECLINATION")
            ' Blank text first becomes "0". Then "-12.5" gives -12.5, while "abc" fails IsNumeric
            ' and gives 0.
            If Len(Trim(strDefault)) = 0 Then
                strDefault = "0"
            End If
            mMagneticDeclination = CDbl(If(IsNumeric(strDefault), CDbl(strDefault), 0))
            strDefault = GetFIMTInfoProp(mIncidentWorkspace, "INCIDENT_COUNTRY")
            If Len(Trim(strDefault)) = 0 Then
                strDefault = ""
            End If
            mIncidentCountry = strDefault
            strDefault = GetFIMTInfoProp(mIncidentWorkspace, "PGDB_TYPE")
            If Len(Trim(strDefault)) = 0 Then
                strDefault = ""
            End If
            mIncidentWrkspcType = strDefault

            ' New instances are created so entries from a previously active incident are
            ' discarded.
            mdctFIMTLayers = New Dictionary(Of String, clsFIMTLayerInfo)
            PopulateLayerDict(CType(mIncidentWorkspace, IFeatureWorkspace), mdctFIMTLayers)

            mdctFIMTFields = New ListDictionary
            PopulateFieldDict(CType(mIncidentWorkspace, IFeatureWorkspace), mdctFIMTFields)

            ' Resolves layers only after the dictionary has entries to resolve.
            FindFIMTLayers()

            'set the ActiveView to the first layer in order to get the spatial reference or
            mIncidentSpatialRef = FindSpatialReference()
        Catch ex As Exception
            m_pLog.WriteLogEntry(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Resets every value to the same defaults GetIncidentInfo uses for missing data. Both
    ''' dictionaries keep their entries but lose their cached layers, domains and geodatabase
    ''' fields. On Error Resume Next lets each reset run even if an earlier step fails.
    ''' </summary>
    Private Sub ClearIncidentInfo()
        On Error Resume Next

        mIncidentName = ""
        mIncidentNumber = ""
        mIncidentUnitId = ""
        mIncidentAgency = ""
        mIncidentContact = ""
        mIncidentPhone = ""
        mIncidentEmail = ""
        mIncidentComments = ""
        mCoordinateFormat = FIMTCoordinateFormat.FIMTDecimalDegrees
        mMagneticDeclination = 0#
        mIncidentCountry = ""
        mIncidentWrkspcType = ""
        'set the ActiveView to the first layer in order to get the spatial reference or
        mIncidentSpatialRef = Nothing
        ClearFIMTLayers()
        ClearFIMTFields()
    End Sub


    ''' <summary>
    ''' Walks every layer in the focus map, nested ones included, and skips non-feature layers,
    ''' layers with invalid data sources and classes without IDataset. A match needs the dataset
    ''' name (case-insensitive) and the very same workspace object, so a same-named class from
    ''' another incident is ignored. The first match wins; Nothing means no match or an error.
    ''' </summary>
    Private Function FindFCLayer(ByRef ClassName As String) As IFeatureLayer

        Try
            Dim pFLayer As IFeatureLayer = Nothing
            Dim pApp As IApplication
            Dim pMxDoc As IMxDocument
            Dim pFClass As IFeatureClass
            Dim pLayer As ILayer
            Dim pMap As IMap
            Dim pDS As IDataset
            Dim pFeatLayer As IFeatureLayer
            Dim pEnumLayer As IEnumLayer

            pApp = CType(mMXApp, IApplication)
            pMxDoc = CType(pApp.Document, IMxDocument)
            pMap = pMxDoc.FocusMap
            If pMap.LayerCount > 0 Then
                pEnumLayer = pMap.Layers(Nothing, True)
                pLayer = pEnumLayer.Next
                While Not pLayer Is Nothing
                    If Not TypeOf pLayer Is IFeatureLayer Then GoTo NextLayer
                    If Not pLayer.Valid Then GoTo NextLayer
                    pFeatLayer = CType(pLayer, IFeatureLayer)
                    pFClass = pFeatLayer.FeatureClass
                    If Not TypeOf pFClass Is IDataset Then GoTo NextLayer
                    pDS = CType(pFClass, IDataset)
                    If pDS.Name = ClassName Then
                        ' Is compares object references, not paths, so the layer must come from
                        ' the exact workspace object the incident holds.
                        If pDS.Workspace Is mIncidentWorkspace Then
                            pFLayer = pFeatLayer
                            Exit While
                        End If
                    End If
NextLayer:
                    pLayer = pEnumLayer.Next
                End While
            End If
            Return pFLayer
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Clearing first means an entry with no match ends as Nothing instead of keeping a layer from
    ''' an earlier map. Each entry is then looked up twice, once by current class name and once by
    ''' history class name.
    ''' </summary>
    Private Sub FindFIMTLayers()
        Try
            If Not mIncidentWorkspace Is Nothing Then
                ClearFIMTLayers()
                For Each layerinfo As clsFIMTLayerInfo In mdctFIMTLayers.Values
                    If Not layerinfo Is Nothing Then
                        With layerinfo
                            .CurrentLayer = FindFCLayer(layerinfo.ClassName)
                            .CurrentHistLayer = FindFCLayer(layerinfo.HistoryClassName)
                        End With
                    End If
                Next
            Else
                m_pLog.WriteLogEntry("FIMTExtension.FindFIMTLayers() - mIncidentWorkspace Is Nothing")
            End If
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Only nulls each entry's current and history layer; the entries stay, and a missing or empty
    ''' dictionary is just logged.
    ''' </summary>
    Private Sub ClearFIMTLayers()
        Try
            If mdctFIMTLayers Is Nothing Then
                m_pLog.WriteLogEntry("ClearFIMTLayers - mdctFIMTLayers object is Nothing")
                Exit Sub
            ElseIf mdctFIMTLayers.Count < 1 Then
                m_pLog.WriteLogEntry("ClearFIMTLayers - mdctFIMTLayers.Count is < 1")
                Exit Sub
            Else
                For Each layerinfo As clsFIMTLayerInfo In mdctFIMTLayers.Values
                    If Not layerinfo Is Nothing Then
                        With layerinfo
                            .CurrentLayer = Nothing
                            .CurrentHistLayer = Nothing
                        End With
                    End If
                Next
            End If
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    ' Given a Incident Workspace, this function puts information
    ' about the incident into a collection of clsFIMTLayerInfo objects (LayerDict)
    ' which each contain information about a FIMT layer
    ' by matching the class name with a class name in the incident workspace.

    ' LayerDict is a dictionary of clsFIMTLayerInfo objects
    ' keyed by a five character layerKey from 00001- 00100 .
    ' This layerkey is implemented to preserve the original behavior as more layers are added to 
    ' the list of FIMT layers defined for the FIMT Extension.

    ' It is our intent to deprecate the "key" in favor of the layer's class name

    Private Sub PopulateLayerDict(ByRef IncidentWorkspace As IFeatureWorkspace, ByRef LayerDict As Dictionary(Of String, clsFIMTLayerInfo))
        'This routine is currentely used on opening an incident workspace to populate the LayerDict to be used in ActivateFIMTIncident
        'This routine needs to be improved in two ways.
        '1. The fields in the FIMT_Template need to have the correct types.
        'The layer add order is the same as the layers need to be for editing, we need the add order value.
        'the most easily read version of GetCursor ComReleaser is at ...Geodatabase/Accessing and Editing Feature
        'Classes and Records/Editing Records/Updating records with the IUpdateCursor

        Try
            Dim LayerInfo As clsFIMTLayerInfo
            Dim lLayerKeyIndex As Integer
            Dim lHistoryClassIndex As Integer
            Dim lClassNameIndex As Integer
            Dim lLayerFileNameIndex As Integer
            Dim lBWLayerFileNameIndex As Integer
            Dim lNoHaloLayerFileNameIndex As Integer
            Dim lNoHaloBWLayerFileNameIndex As Integer
            Dim lHistoryGroupIndex As Integer
            Dim lShapeFileNameIndex As Integer
            Dim lHistShapeFileNameIndex As Integer
            Dim lLayerAddOrderIndex As Integer
            Dim lSymbolDialogOrderIndex As Integer
            Dim pRow As IRow
            Dim pCursor As ICursor
            Dim pTable As ITable

            ' Clearing first means a missing FIMT_LayerInfo table leaves the dictionary empty
            ' rather than holding the previous incident's entries.
            LayerDict.Clear()

            ' ComReleaser releases the table and cursor when the Using block ends, including on
            ' the early Exit Sub.
            Using pComReleaser As New ComReleaser
                pTable = IncidentWorkspace.OpenTable("FIMT_LayerInfo")
                If pTable Is Nothing Then
                    m_pLog.HandleErrorNET("Extension", "clsFIMTExtension.PopulateLayerDict() - pTable is NULL")
                    Exit Sub
                End If
                pComReleaser.ManageLifetime(pTable)
                'Set up index handles for the fields in the FIMT_LayerInfo tables
                lLayerKeyIndex = pTable.FindField("LayerKey")
                lClassNameIndex = pTable.FindField("ClassName")
                lHistoryClassIndex = pTable.FindField("HistoryClassName")
                lLayerFileNameIndex = pTable.FindField("LayerFileName")
                lBWLayerFileNameIndex = pTable.FindField("BWLayerFileName")
                lNoHaloLayerFileNameIndex = pTable.FindField("NoHaloLayerFileName")
                lNoHaloBWLayerFileNameIndex = pTable.FindField("NoHaloBWLayerFileName")
                lHistoryGroupIndex = pTable.FindField("HistoryGroup")
                lShapeFileNameIndex = pTable.FindField("ShapeFileName")
                lHistShapeFileNameIndex = pTable.FindField("HistShapeFileName")
                lLayerAddOrderIndex = pTable.FindField("LayerAddOrder")
                lSymbolDialogOrderIndex = pTable.FindField("IncSymbolOrder")

                ' A non-recycling cursor gives a separate row object on each NextRow, which the
                ' Finally below releases after use.
                pCursor = pTable.Search(Nothing, False)

                pComReleaser.ManageLifetime(pCursor)
                pRow = pCursor.NextRow
                While Not pRow Is Nothing
                    ' The per-row Try means a bad row is logged and skipped while the remaining
                    ' rows still load.
                    Try
                        LayerInfo = New clsFIMTLayerInfo
                        With LayerInfo
                            'Get the row value for each field type and add it to the clsLayerInfo Class
                            .LayerKey = CStr(GetVal(pRow, lLayerKeyIndex))
                            .ClassName = CStr(GetVal(pRow, lClassNameIndex))
                            .HistoryClassName = CStr(GetVal(pRow, lHistoryClassIndex))
                            .LayerFileName = GetLayerFile(.ClassName, False, False)
                            .BWLayerFileName = GetLayerFile(.ClassName, True, False)
                            .NoHaloLayerFileName = GetLayerFile(.ClassName, False, True)
                            .NoHaloBWLayerFileName = GetLayerFile(.ClassName, True, True)
                            .LayerAddOrder = GetLayerOrder(.ClassName)
                            .SymbolDialogOrder = GetSymbolOrder(.ClassName)
                            .HistoryGroup = CStr(GetVal(pRow, lHistoryGroupIndex))
                            .ShapeFileName = CStr(GetVal(pRow, lShapeFileNameIndex))
                            .HistShapeFileName = CStr(GetVal(pRow, lHistShapeFileNameIndex))
                            .CurrentLayer = Nothing
                            .CurrentHistLayer = Nothing
                        End With
                        ' Dictionary.Add throws on a duplicate LayerKey; the inner Catch logs it,
                        ' so the first row with that key is kept.
                        LayerDict.Add(LayerInfo.LayerKey, LayerInfo)
                    Catch ex As Exception
                        m_pLog.HandleErrorNET("Extension", ex.ToString)
                    Finally
                        ESRI.ArcGIS.ADF.ComReleaser.ReleaseCOMObject(pRow)
                    End Try

                    pRow = pCursor.NextRow
                End While
            End Using
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Maps a class name, ignoring case, to its add position: firepolygon 1, perimetersector 2,
    ''' fireline 3, firepoint 4, assignmentbreak 5, annopoints 6, annobreaks 7. Any other name gives
    ''' -1.
    ''' </summary>
    Private Function GetLayerOrder(ByVal className As String) As Short 'changed 11/30/24 with className.ToLower 
        Dim lAddOrder As Short = -1
        'This should be extended by returning to each clsFIMTLayerInfo object the order that the layer should be added to the the focus map

        Select Case className.ToLower
            Case "assignmentbreak"
                lAddOrder = 5
            Case "firepoint"
                lAddOrder = 4
            Case "fireline"
                lAddOrder = 3
            Case "perimetersector"
                lAddOrder = 2
            Case "firepolygon"
                lAddOrder = 1
            Case "annopoints"
                lAddOrder = 6
            Case "annobreaks"
                lAddOrder = 7
            Case Else
        End Select
        'Return something if this is out of bounds
        Return lAddOrder

    End Function

    ''' <summary>
    ''' Same class names in a different order: assignmentbreak 1, firepoint 2, fireline 3,
    ''' perimetersector 4, firepolygon 5, with annopoints 6 and annobreaks 7. So the first five run
    ''' opposite to GetLayerOrder, and unknown names give -1.
    ''' </summary>
    Private Function GetSymbolOrder(ByVal className As String) As Short 'changed 11/30/24 with className.ToLower 
        Dim lAddOrder As Short = -1
        'This should be extended by returning to each clsFIMTLayerInfo object the order that the layer should be added to the the focus map

        Select Case className.ToLower
            Case "assignmentbreak"
                lAddOrder = 1
            Case "firepoint"
                lAddOrder = 2
            Case "fireline"
                lAddOrder = 3
            Case "perimetersector"
                lAddOrder = 4
            Case "firepolygon"
                lAddOrder = 5
            Case "annopoints"
                lAddOrder = 6
            Case "annobreaks"
                lAddOrder = 7
            Case Else
        End Select
        'Return something if this is out of bounds
        Return lAddOrder

    End Function

    ''' <summary>
    ''' Builds a layer file name from the class name as stored. The BW prefix applies only to
    ''' firepoint, fireline, perimetersector and firepolygon; the NoHalo suffix only to
    ''' assignmentbreak and firepoint. For example ("FirePoint", True, True) gives
    ''' BWFirePointNoHalo.lyr, ("FireLine", False, True) gives FireLine.lyr, and ("AssignmentBreak",
    ''' True, False) gives AssignmentBreak.lyr.
    ''' </summary>
    Private Function GetLayerFile(ByVal className As String, ByVal blackandwhite As Boolean, ByVal nohalo As Boolean) As String
        Dim filePrefix As String = ""
        Dim fileSuffix As String = ""

        Select Case className.ToLower
            Case "assignmentbreak"
                If nohalo Then
                    fileSuffix = "NoHalo"
                End If
            Case "firepoint"
                If blackandwhite Then
                    filePrefix = "BW"
                End If
                If nohalo Then
                    fileSuffix = "NoHalo"
                End If
            Case "fireline", "perimetersector", "firepolygon"
                If blackandwhite Then
                    filePrefix = "BW"
                End If
            Case Else
        End Select
        ' className keeps its original casing, so the file name follows the table's spelling and
        ' not the lowercase case labels.
        Return filePrefix & className & fileSuffix & ".lyr"
    End Function

    ''' <summary>
    ''' Returns fallthru, an empty string by default, when the column is missing (negative index as
    ''' FindField gives) or the value is DBNull; otherwise the raw value, so callers' CStr never
    ''' sees DBNull.
    ''' </summary>
    Private Function GetVal(ByVal pRow As IRow, ByVal fieldIndex As Integer, Optional ByVal fallthru As Object = "") As Object
        If fieldIndex < 0 OrElse IsDBNull(pRow.Value(fieldIndex)) Then
            Return fallthru
        Else
            Return pRow.Value(fieldIndex)
        End If
    End Function

    ''' <summary>
    ''' Keeps every entry and only nulls its Domain and GDBField; SHPField is left as is. Changing
    ''' properties on the stored objects does not change the collection, so the enumeration stays
    ''' valid while it runs.
    ''' </summary>
    Private Sub ClearFIMTFields()
        Try
            If mdctFIMTFields Is Nothing Then
                m_pLog.WriteLogEntry("ClearFIMTFields - mdctFIMTFields object is Nothing")
                Exit Sub
            ElseIf mdctFIMTFields.Count < 0 Then
                m_pLog.WriteLogEntry("ClearFIMTFields - mdctFIMTFields.Count is < 0")
                Exit Sub
            ElseIf mdctFIMTFields.GetEnumerator Is Nothing Then
                m_pLog.WriteLogEntry("ClearFIMTFields - mdctFIMTFields.GetEnumerator is Nothing")
                Exit Sub
            Else
                Dim ieList As System.Collections.IEnumerator = mdctFIMTFields.GetEnumerator
                ieList.Reset()
                Dim FieldInfo As clsFIMTFieldInfo
                While ieList.MoveNext()
                    Dim iObject As Object = CType(ieList.Current, System.Collections.DictionaryEntry).Key
                    If Not iObject Is Nothing Then
                        If Not mdctFIMTFields.Item(iObject) Is Nothing Then
                            FieldInfo = CType(mdctFIMTFields.Item(iObject), clsFIMTFieldInfo)
                            FieldInfo.Domain = Nothing
                            FieldInfo.GDBField = Nothing
                        End If
                    End If
                End While
            End If
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    'Purpose: Build a dictionary of clsFIMTFieldInfo objects from the FIMT_FieldNames table that are sometimes needed during the creation of FIMT incidents.
    'The ListDictionary key is the GDBFieldName and the value is a clsFIMTFieldInfo.

    'Inputs:
    '1. The incident workspace. (See how it is done from
    'http://help.arcgis.com/en/sdk/10.0/arcobjects_net/conceptualhelp/index.html#//00010000004p000000)...
    'Action: To import to the dictionary from the FIMT_FieldNames table the GDB and the shape names above.

    Private Sub PopulateFieldDict(ByRef IncidentWorkspace As IFeatureWorkspace, ByRef FieldDict As ListDictionary)
        ' Rebuilds the field dictionary from FIMT_FieldNames and resolves each named domain
        ' through the workspace's IWorkspaceDomains. Unlike PopulateLayerDict, it reads columns
        ' directly by index, so all four must exist; a row that fails is logged and skipped.
        Try
            Dim lFimtFieldNameIndex As Integer
            Dim lShapeFieldNameIndex As Integer
            Dim lCodeFieldNameIndex As Integer
            Dim lDomainNameIndex As Integer
            Dim pWorkspaceDomains As ESRI.ArcGIS.Geodatabase.IWorkspaceDomains
            pWorkspaceDomains = CType(IncidentWorkspace, ESRI.ArcGIS.Geodatabase.IWorkspaceDomains)

            Dim pFieldInfo As clsFIMTFieldInfo

            Dim pRow As IRow
            Dim pCursor As ICursor
            Dim pTable As ITable

            ' Cleared first so a missing table leaves the dictionary empty rather than holding
            ' another incident's fields.
            FieldDict.Clear()

            Using pComReleaser As New ComReleaser
                pTable = IncidentWorkspace.OpenTable("FIMT_FieldNames")
                If pTable Is Nothing Then
                    m_pLog.HandleErrorNET("Extension", "clsFIMTExtension.PopulateFieldDict() - pTable is NULL")
                    Exit Sub
                End If
                pComReleaser.ManageLifetime(pTable)
                'Set up index handles for the fields in the FIMT_FieldNames table
                lFimtFieldNameIndex = pTable.FindField("GDBFieldName")
                lShapeFieldNameIndex = pTable.FindField("ShapeFieldName")
                lCodeFieldNameIndex = pTable.FindField("CodeFieldName")
                lDomainNameIndex = pTable.FindField("DomainName")

                ' The non-recycling cursor gives a new row object each time, released in the
                ' Finally below.
                pCursor = pTable.Search(Nothing, False)
                pComReleaser.ManageLifetime(pCursor)
                pRow = pCursor.NextRow
                While Not pRow Is Nothing
                    Try
                        pFieldInfo = New clsFIMTFieldInfo
                        With pFieldInfo
                            'Get the row value for each field and add it to the clsFIMTFieldInfo Class
                            .GDBFieldName = CStr(IIf(IsDBNull(pRow.Value(lFimtFieldNameIndex)), "", pRow.Value(lFimtFieldNameIndex)))
                            .ShapeFieldName = CStr(IIf(IsDBNull(pRow.Value(lShapeFieldNameIndex)), "", pRow.Value(lShapeFieldNameIndex)))
                            .CodeFieldName = CStr(IIf(IsDBNull(pRow.Value(lCodeFieldNameIndex)), "", pRow.Value(lCodeFieldNameIndex)))
                            .DomainName = CStr(IIf(IsDBNull(pRow.Value(lDomainNameIndex)), "", pRow.Value(lDomainNameIndex)))
                            ' A domain is looked up only when a name is given; a blank DomainName
                            ' leaves Domain as Nothing.
                            If .DomainName <> "" Then
                                .Domain = pWorkspaceDomains.DomainByName(.DomainName)
                            Else
                                .Domain = Nothing
                            End If
                            .GDBField = Nothing
                            .SHPField = Nothing
                        End With
                        ' ListDictionary.Add throws on a duplicate GDBFieldName; the Catch logs it
                        ' and the first row with that name is kept.
                        FieldDict.Add(pFieldInfo.GDBFieldName, pFieldInfo)
                    Catch ex As Exception
                        m_pLog.HandleErrorNET("Extension", ex.ToString)
                    Finally
                        ESRI.ArcGIS.ADF.ComReleaser.ReleaseCOMObject(pRow)
                    End Try

                    pRow = pCursor.NextRow
                End While
            End Using
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the layer entries and returns the spatial reference of the first entry reached that
    ''' has a resolved current layer, falling back to that entry's history layer. It returns Nothing
    ''' when no incident is open, the dictionary is missing or empty, or no entry has resolved.
    ''' </summary>
    Private Function FindSpatialReference() As ISpatialReference
        Try
            FindSpatialReference = Nothing
            If Not mIncidentWorkspace Is Nothing Then
                If mdctFIMTLayers Is Nothing Then
                    m_pLog.WriteLogEntry("FindSpatialReference - mdctFIMTLayers object is Nothing")
                    Return Nothing
                ElseIf mdctFIMTLayers.Count < 0 Then
                    m_pLog.WriteLogEntry("FindSpatialReference - mdctFIMTLayers.Count is < 0")
                    Return Nothing
                ElseIf mdctFIMTLayers Is Nothing OrElse mdctFIMTLayers.Count < 1 Then
                    m_pLog.WriteLogEntry("FindSpatialReference - mdctFIMTLayers.GetEnumerator is Nothing")
                    Return Nothing
                Else
                    For Each pLayerInfo As clsFIMTLayerInfo In mdctFIMTLayers.Values
                        If Not pLayerInfo Is Nothing Then
                            If Not pLayerInfo.CurrentLayer Is Nothing Then
                                Return CType(GetLayerSpatialRef(pLayerInfo.CurrentLayer), ISpatialReference)
                            ElseIf Not pLayerInfo.CurrentHistLayer Is Nothing Then
                                Return CType(GetLayerSpatialRef(pLayerInfo.CurrentHistLayer), ISpatialReference)
                            End If
                        End If
                    Next pLayerInfo
                End If
            End If
        Catch ex As Exception
            m_pLog.WriteLogEntry(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when the layer is Nothing (TypeOf is False for Nothing) or its feature class
    ''' is not an IGeoDataset; an exception is logged and also gives Nothing.
    ''' </summary>
    Private Function GetLayerSpatialRef(ByRef FeatureLayer As IFeatureLayer) As Object
        Try
            If TypeOf FeatureLayer Is IFeatureLayer Then
                Dim pGeoDataset As IGeoDataset
                Dim pFeatureClass As IFeatureClass = FeatureLayer.FeatureClass
                If TypeOf pFeatureClass Is IGeoDataset Then
                    pGeoDataset = CType(pFeatureClass, IGeoDataset)
                    Return pGeoDataset.SpatialReference
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            GetLayerSpatialRef = Nothing
            m_pLog.WriteLogEntry(ex.ToString)
        End Try
    End Function

End Class
