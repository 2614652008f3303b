' Tracks the incident that the add-in extension is working on and opens geodatabases as incidents.
' A workspace counts as an incident only if it holds the FIMT_IncidentInfo table, which is read
' and written as property/value rows. OpenFIMTIncident opens a workspace from a path, while
' ActivateFIMTIncident takes one that is already open. Both then copy the spatial reference and
' the info-table values onto the extension's IIncidentInfo, and either verify the layers already
' in the map or load them. Almost every routine catches its own errors, logs them through m_pLog
' and returns Nothing, False or "". Option Compare Text makes string comparisons such as sExt =
' "gdb" case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework

Imports System.IO
Imports System.Reflection
Imports Microsoft.VisualBasic

Imports ESRI.ArcGIS.Desktop.AddIns
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.esriSystem

Public Module modCom_Extension

    'Handles basic functions associated with accessing the current working incident.

#Region "FIMT Workspace Information"

    ''' <summary>
    ''' Reads IncidentWorkspace from the extension found by GetIncidentInfo. It returns Nothing when
    ''' no extension instance is available or when the lookup throws; the exception is logged in
    ''' that case.
    ''' </summary>
    Public Function GetFIMTWorkspace() As IWorkspace
        'Returns the current workspace object from the FIMT extension (if that extension is loaded).

        Try
            Dim pFIMT As IIncidentInfo = GetIncidentInfo()

            ' With no extension instance there is no current incident, so Nothing is returned
            ' without logging anything.
            If pFIMT Is Nothing Then
                GetFIMTWorkspace = Nothing
                Exit Function
            End If

            GetFIMTWorkspace = pFIMT.IncidentWorkspace

        Catch ex As Exception
            modExtensionNETGlobals.m_pLog.HandleErrorNET("Extension", ex.ToString)
            GetFIMTWorkspace = Nothing
        End Try

    End Function

    ''' <summary>
    ''' True only when GetFIMTWorkspace returns an object. That function already traps its own
    ''' errors, so a failure there also ends up here as False.
    ''' </summary>
    Public Function HasFimtWorkspace() As Boolean
        ' Makes sure that workspace is not nothing
        Try
            Dim pWS As IWorkspace = Nothing
            pWS = GetFIMTWorkspace()
            HasFimtWorkspace = (Not pWS Is Nothing)
        Catch ex As Exception
            modExtensionNETGlobals.m_pLog.HandleErrorNET("Extension", ex.ToString)
            HasFimtWorkspace = False
        End Try
    End Function

    ''' <summary>
    ''' The only test is whether the workspace lists a top-level table named FIMT_IncidentInfo. The
    ''' incident feature dataset and the layers are not checked here, so a workspace can pass this
    ''' test and still fail GetFIMTSpatRefFromWksp.
    ''' </summary>
    Public Function IsWorkspaceFIMT(ByRef pWS As IWorkspace) As Boolean
        'Checks the given workspace object to ensure that it contains the set of datasets necessary to be a FIMT workspace.

        Try
            Dim bFound As Boolean = False

            'Test for the FIMT information table
            Dim pTable As IDataset
            Dim pEnumTable As IEnumDataset

            ' A Nothing workspace throws at this call; the Catch turns that into False.
            pEnumTable = pWS.Datasets(ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTTable)
            pTable = pEnumTable.Next
            Do Until pTable Is Nothing
                ' The match ignores case, so "fimt_incidentinfo" is accepted. Only table datasets
                ' are enumerated, so a feature class with this name would not count.
                If UCase(pTable.Name) = UCase("FIMT_IncidentInfo") Then
                    bFound = True
                    Exit Do
                End If
                pTable = pEnumTable.Next
            Loop

            IsWorkspaceFIMT = bFound

        Catch ex As Exception
            modExtensionNETGlobals.m_pLog.HandleErrorNET("Extension", ex.ToString)
            IsWorkspaceFIMT = False
        End Try

    End Function

    ''' <summary>
    ''' Casts the workspace to IFeatureWorkspace, opens the feature dataset named "incident" and
    ''' returns its spatial reference. Any failure is logged and gives Nothing, so the incident's
    ''' IncidentSpatialRef can end up Nothing.
    ''' </summary>
    Public Function GetFIMTSpatRefFromWksp(ByRef pWksp As IWorkspace) As ISpatialReference
        'Accesses the spatial reference object from the incident feature dataset.
        'This object is used to define the projection for that workspace

        Try
            Dim pFWksp As IFeatureWorkspace
            Dim pFDS As IGeoDataset

            ' Option Strict Off allows this implicit interface cast. A workspace that does not
            ' support IFeatureWorkspace throws here, and the Catch returns Nothing.
            pFWksp = pWksp

            pFDS = pFWksp.OpenFeatureDataset("incident")

            If pFDS Is Nothing Then
                ' Err.Raise throws at once, so a missing dataset goes through the same
                ' log-and-Nothing path as any other failure.
                Err.Raise(10000, "Can't find incident feature dataset : incident in workspace: " & pWksp.PathName)
            End If

            GetFIMTSpatRefFromWksp = pFDS.SpatialReference

        Catch ex As Exception
            modExtensionNETGlobals.m_pLog.HandleErrorNET("Extension", ex.ToString)
            GetFIMTSpatRefFromWksp = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Compares every feature layer in every map of the document against the given workspace, by
    ''' object identity. The first match returns True. Every error gives False, so that the callers
    ''' load layers instead of treating the incident as already open.
    ''' </summary>
    Public Function IsWorkspaceLoaded(ByRef pWksp As IWorkspace, ByRef pApp As IApplication) As Boolean
        'Checks to see if a workspace currently has layers loaded from it in ArcMap.

        Try
            'This function is used to check for an incident, when one is not (or is not believed to be) open. So,
            'all errors returning "True" (exists) will result in a crash attempt at opening the workspace. So ALL
            'errors must return FALSE.
            'This is just to keep the user from opening an incident twice.

            'Workspace passed in, App passed in, it loops through all the views in all the maps and answers if they 
            'are using the given workspace

            Dim bLoaded As Boolean = False

            Dim pMxDoc As IMxDocument = pApp.Document
            Dim i As Integer
            Dim pFT As IFeatureLayer
            Dim pMap As IMap
            Dim pLayerCol As IEnumLayer
            Dim pID As UID
            Dim pMapsColl As IMaps
            Dim pLayer As ILayer
            Dim pFLayer As IFeatureLayer
            Dim pFDS As IDataset

            pMapsColl = pMxDoc.Maps
            pLayer = Nothing
            pFLayer = Nothing
            pID = New UID
            pID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"

            For i = 0 To pMapsColl.Count - 1
                pMap = pMapsColl(i)
                If pMap.LayerCount > 0 Then
                    ' Passing Nothing as the UID enumerates layers of every type. True makes the
                    ' enumeration go inside group layers, so feature layers nested in groups are
                    ' checked as well.
                    pLayerCol = pMap.Layers(Nothing, True)
                    pLayerCol.Reset()

                    pLayer = pLayerCol.Next
                    Do While pLayer IsNot Nothing
                        ' Only feature layers count. Raster or table layers drawn from the same
                        ' workspace do not mark it as loaded.
                        If TypeOf pLayer Is IFeatureLayer Then
                            pFT = pLayer
                            ' A layer with a broken data source has no feature class; the null
                            ' check on the next line skips such layers instead of throwing.
                            pFDS = pFT.FeatureClass
                            ' "Is" compares object references, not paths. A layer counts only when
                            ' its workspace is the very same object that was passed in.
                            If Not pFDS Is Nothing AndAlso pFDS.Workspace Is pWksp Then
                                pWksp = pFDS.Workspace
                                bLoaded = True
                                ' Exit For leaves both the layer loop and the map loop at the
                                ' first match.
                                Exit For
                            End If
                        End If
                        pLayer = pLayerCol.Next()
                    Loop

                End If
            Next 'Maps loop

            pLayer = Nothing
            pFLayer = Nothing
            pFT = Nothing
            pMap = Nothing
            pMxDoc = Nothing
            pID = Nothing
            pLayerCol = Nothing

            IsWorkspaceLoaded = bLoaded

        Catch ex As Exception
            modExtensionNETGlobals.m_pLog.HandleErrorNET("Extension", ex.ToString)
            IsWorkspaceLoaded = False
        End Try

    End Function

#End Region

#Region "Incident Information"

    ''' <summary>
    ''' Makes an already-open workspace the current incident. A Nothing workspace is silently
    ''' ignored. A workspace that fails IsWorkspaceFIMT only shows a message box. Unlike
    ''' OpenFIMTIncident, empty property values are stored as they are, without replacing them with
    ''' "blank". If GetIncidentInfo returns Nothing, the first assignment throws and the Catch logs
    ''' it.
    ''' </summary>
    Public Sub ActivateFIMTIncident(ByRef pFIMTWksp As IWorkspace, ByRef pApp As IApplication)
        'Sets the FIMT extension to act on the chosen incident.

        Try
            Dim pFIMT As IIncidentInfo = GetIncidentInfo()
            Dim pDoc As IMxDocument

            If Not pFIMTWksp Is Nothing Then
                If IsWorkspaceFIMT(pFIMTWksp) Then
                    ' The workspace is set before any property is read. If a later step throws,
                    ' the extension already points at the new workspace while still holding the
                    ' old incident's name and other values.
                    pFIMT.IncidentWorkspace = pFIMTWksp

                    pFIMT.IncidentSpatialRef = GetFIMTSpatRefFromWksp(pFIMTWksp)
                    pFIMT.IncidentName = GetFIMTInfoProp(pFIMTWksp, "INCIDENT_NAME")
                    pFIMT.IncidentNumber = GetFIMTInfoProp(pFIMTWksp, "INCIDENT_NUMBER")
                    pFIMT.IncidentUnitId = GetFIMTInfoProp(pFIMTWksp, "INCIDENT_UNIT_ID")
                    pFIMT.IncidentAgency = GetFIMTInfoProp(pFIMTWksp, "AGENCY")
                    pFIMT.IncidentContact = GetFIMTInfoProp(pFIMTWksp, "CONTACT")
                    pFIMT.IncidentPhone = GetFIMTInfoProp(pFIMTWksp, "PHONE")
                    pFIMT.IncidentEmail = GetFIMTInfoProp(pFIMTWksp, "EMAIL")
                    pFIMT.IncidentComments = GetFIMTInfoProp(pFIMTWksp, "COMMENTS")

                    'check magnetic declination and coordinate format if nothing or wrong load defaults
                    Dim pDecString As String = Trim(GetFIMTInfoProp(pFIMTWksp, "MAGNETIC_DECLINATION"))
                    Dim pFormatString As String = Trim(GetFIMTInfoProp(pFIMTWksp, "COORDINATE_FORMAT"))

                    'magnetic declination may have a value of zero, and still be valid
                    If IsNumeric(pDecString) Then
                        ' The text is trimmed and must be numeric. For example, " 14.5 " becomes
                        ' 14.5, while an empty value (including the "" that a failed read returns)
                        ' becomes 0.
                        pFIMT.MagneticDeclination = CDbl(pDecString)
                    Else
                        pFIMT.MagneticDeclination = 0
                    End If

                    ' The stored text is taken as a Short code; for example "2" gives 2, and
                    ' non-numeric text falls back to decimal degrees. A value outside the Short
                    ' range, such as "40000", makes CShort throw. The Catch then logs it and the
                    ' layer and caption steps are skipped.
                    If IsNumeric(pFormatString) Then
                        pFIMT.CoordinateFormat = CShort(pFormatString)
                    Else
                        pFIMT.CoordinateFormat = modExtensionNETGlobals.FIMTCoordinateFormat.FIMTDecimalDegrees
                    End If

                    pDoc = pApp.Document

                    ' If the map already shows this workspace, its layers are verified and the
                    ' view is refreshed rather than added a second time. Otherwise the layers are
                    ' loaded into the focus map, with a label built as name::unit::number.
                    If IsWorkspaceLoaded(pFIMTWksp, pApp) Then
                        VerifyFIMTLayers(pApp, pFIMTWksp, pDoc.FocusMap)
                        pDoc.UpdateContents()
                        pApp.RefreshWindow()
                    Else
                        LoadFIMTlayers(pApp, pFIMTWksp, pFIMT.IncidentName + "::" + pFIMT.IncidentUnitId + "::" + pFIMT.IncidentNumber, pFIMT, pDoc.FocusMap)
                    End If

                    ' RefreshCaption's Try block is empty, so this call currently has no effect.
                    RefreshCaption(pApp)
                Else
                    MsgBox("This is not a FIMT incident geodatabase!", MsgBoxStyle.Critical, "modFIMTWorkspace")
                End If
            End If
        Catch ex As Exception
            modExtensionNETGlobals.m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Chooses the workspace factory from the last three characters of the path. A path ending in
    ''' "gdb" (any case) opens as a file geodatabase; any other path, for example one ending in
    ''' ".mdb", opens with the Access factory. An empty path leaves the workspace Nothing, so
    ''' nothing happens.
    ''' </summary>
    Public Sub OpenFIMTIncident(ByRef pApp As IApplication, ByRef sPath As String)
        'Opens an incident based on a path passed into the function.

        Try
            Dim pIncident As IIncidentInfo = GetIncidentInfo()
            Dim pFIMTWksp As IWorkspace = Nothing
            Dim pDoc As IMxDocument
            Dim pName As IName
            Dim pWksName As IWorkspaceName
            Dim sExt As String
            Dim sValue As String

            If Len(sPath) > 0 Then
                sExt = Microsoft.VisualBasic.Right(sPath, 3)
                pWksName = New WorkspaceName
                If sExt = "gdb" Then
                    pWksName.WorkspaceFactoryProgID = "esriDataSourcesGDB.FileGDBWorkspaceFactory"
                Else
                    pWksName.WorkspaceFactoryProgID = "esriDataSourcesGDB.AccessWorkspaceFactory"
                End If
                pWksName.PathName = sPath
                pName = pWksName
                pWksName = Nothing
                ' IName.Open creates the workspace through the factory named by the ProgID. A bad
                ' path or the wrong type throws here, and the outer Catch logs it.
                pFIMTWksp = pName.Open
                pName = Nothing
            End If

            If Not pFIMTWksp Is Nothing Then
                If IsWorkspaceFIMT(pFIMTWksp) Then
                    pIncident.IncidentWorkspace = pFIMTWksp

                    ' Name, number and unit are stored without substitution. If all three are
                    ' empty, the label passed to LoadFIMTlayers is just "::::".
                    pIncident.IncidentSpatialRef = GetFIMTSpatRefFromWksp(pFIMTWksp)
                    pIncident.IncidentName = GetFIMTInfoProp(pFIMTWksp, "INCIDENT_NAME")
                    pIncident.IncidentNumber = GetFIMTInfoProp(pFIMTWksp, "INCIDENT_NUMBER")
                    pIncident.IncidentUnitId = GetFIMTInfoProp(pFIMTWksp, "INCIDENT_UNIT_ID")

                    sValue = Trim(GetFIMTInfoProp(pFIMTWksp, "AGENCY"))
                    ' Empty or whitespace-only values are stored as the literal text "blank". This
                    ' also covers the "" that GetFIMTInfoProp returns when the row is missing or
                    ' the read fails.
                    If Len(Trim(sValue)) = 0 Then
                        pIncident.IncidentAgency = "blank"
                    Else
                        pIncident.IncidentAgency = sValue
                    End If

                    sValue = Trim(GetFIMTInfoProp(pFIMTWksp, "CONTACT"))
                    If Len(Trim(sValue)) = 0 Then
                        pIncident.IncidentContact = "blank"
                    Else
                        pIncident.IncidentContact = sValue
                    End If

                    sValue = Trim(GetFIMTInfoProp(pFIMTWksp, "PHONE"))
                    If Len(Trim(sValue)) = 0 Then
                        pIncident.IncidentPhone = "blank"
                    Else
                        pIncident.IncidentPhone = sValue
                    End If

                    sValue = Trim(GetFIMTInfoProp(pFIMTWksp, "EMAIL"))
                    If Len(Trim(sValue)) = 0 Then
                        pIncident.IncidentEmail = "blank"
                    Else
                        pIncident.IncidentEmail = sValue
                    End If

                    sValue = Trim(GetFIMTInfoProp(pFIMTWksp, "COMMENTS"))
                    If Len(Trim(sValue)) = 0 Then
                        pIncident.IncidentComments = "blank"
                    Else
                        pIncident.IncidentComments = sValue
                    End If


                    'check magnetic declination and coordinate format if nothing or wrong load defaults
                    'magnetic declination
                    sValue = Trim(GetFIMTInfoProp(pFIMTWksp, "MAGNETIC_DECLINATION"))
                    If IsNumeric(sValue) Then
                        pIncident.MagneticDeclination = CDbl(sValue)
                    Else
                        pIncident.MagneticDeclination = 0
                    End If

                    'coordinate format
                    sValue = Trim(GetFIMTInfoProp(pFIMTWksp, "COORDINATE_FORMAT"))
                    If IsNumeric(sValue) Then
                        pIncident.CoordinateFormat = CShort(sValue)
                    Else
                        pIncident.CoordinateFormat = modExtensionNETGlobals.FIMTCoordinateFormat.FIMTDecimalDegrees
                    End If

                    pDoc = pApp.Document

                    If IsWorkspaceLoaded(pFIMTWksp, pApp) Then
                        'run the verify layers function passing in the current workspace
                        VerifyFIMTLayers(pApp, pFIMTWksp, pDoc.FocusMap)
                        pDoc.UpdateContents()
                        pApp.RefreshWindow()
                    Else
                        'if the workspace is not loaded - go ahead and open it and add the layers
                        LoadFIMTlayers(pApp, pFIMTWksp, pIncident.IncidentName + "::" + pIncident.IncidentUnitId + "::" + pIncident.IncidentNumber, pIncident, pDoc.FocusMap)
                    End If

                    RefreshCaption(pApp)
                Else
                    MsgBox("This is not a FIMT incident geodatabase!", MsgBoxStyle.Critical, "modFIMTWorkspace")
                End If
            End If
        Catch ex As Exception
            modExtensionNETGlobals.m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The Try block is empty, so calling this routine does nothing, and nothing can reach the
    ''' Catch.
    ''' </summary>
    Public Sub RefreshCaption(ByRef mApp As IApplication)
        'Formerly redrew the toolbar caption with the current incident information. Deprecated.

        Try

        Catch ex As Exception
            modExtensionNETGlobals.m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' True only when a current incident workspace exists and an edit session is open on it. The
    ''' implicit cast to IWorkspaceEdit relies on Option Strict Off, and a failure there is logged
    ''' and gives False.
    ''' </summary>
    Public Function EditingIncident(ByRef MXApp As IMxApplication) As Boolean
        Try
            Dim bEditing As Boolean = False
            Dim pWksp As IWorkspace = GetFIMTWorkspace()

            If pWksp IsNot Nothing Then
                Dim pEdit As IWorkspaceEdit = pWksp
                bEditing = pEdit.IsBeingEdited()
            Else
                bEditing = False
            End If

            EditingIncident = bEditing

        Catch ex As Exception
            modExtensionNETGlobals.m_pLog.HandleErrorNET("Extension", ex.ToString)
            EditingIncident = False
        End Try
    End Function

    ''' <summary>
    ''' Looks for the Access lock file that sits next to a personal geodatabase. If one exists, the
    ''' user is asked whether to delete it. The function returns True when opening can go ahead (no
    ''' lock file, or the lock file was deleted) and False on Cancel or on any error.
    ''' </summary>
    Private Function CheckLockedMDB(ByRef MDBPath As String) As Boolean
        Try
            Dim DoContinue As Boolean = True

            ' LastIndexOf gives the zero-based position of the last dot, which equals the length
            ' of the text before it, so "C:\data\fire.mdb" becomes "C:\data\fire.ldb". A path with
            ' no dot gives -1, Left throws, and the result is False.
            Dim sPath As String = Left(MDBPath, MDBPath.LastIndexOf(".")) & ".ldb"
            Dim lockFile As FileInfo
            Dim sMsg As String

            lockFile = New FileInfo(sPath)
            If lockFile.Exists = True Then
                sMsg = "The incident database you asked to open has a lock file associated with it. " & vbCrLf & _
                        "This may indicate that another user has this incident open, or it is " & vbCrLf & _
                        "open in another ArcMap session on your machine." & vbCrLf & vbCrLf & _
                        "If you are certain that the incident is not being used, click ""OK"", and " & vbCrLf & _
                        "the lock file will be deleted, and the incident will be opened." & vbCrLf & vbCrLf & _
                        "If you are not certain, click ""Cancel"", and the incident will not be opened."

                ' A read-only file has its attributes reset before it is deleted. If the delete
                ' fails, for example because the file is still held open, the Catch returns False.
                If MsgBox(sMsg, MsgBoxStyle.OkCancel, "Lock file detected") = MsgBoxResult.Ok Then
                    If lockFile.IsReadOnly = True Then
                        File.SetAttributes(sPath, FileAttributes.Normal)
                        File.Delete(sPath)
                    Else
                        File.Delete(sPath)
                    End If
                Else
                    DoContinue = False
                End If
            End If

            CheckLockedMDB = DoContinue

        Catch ex As Exception
            modExtensionNETGlobals.m_pLog.HandleErrorNET("Extension", ex.ToString)
            CheckLockedMDB = False
        End Try

    End Function

    ''' <summary>
    ''' Looks up the add-in's FimtExtension instance by its add-in ID and returns it through its
    ''' IIncidentInfo interface. Most callers treat a Nothing result as "no current incident".
    ''' </summary>
    Public Function GetIncidentInfo() As IIncidentInfo

        Return ESRI.ArcGIS.Desktop.AddIns.AddIn.FromID(Of FimtExtension)(My.ThisAddIn.IDs.FimtExtension)

    End Function

#End Region

#Region "FIMT Info Table"
    ''' <summary>
    ''' Reads Prop_Value from the first row whose Property column equals sProperty. A DBNull value
    ''' gives "". A missing table, row or field also gives "" and a log entry, so callers cannot
    ''' tell a missing property from an empty one.
    ''' </summary>
    Public Function GetFIMTInfoProp(ByRef pWkSpace As IWorkspace, ByRef sProperty As String) As String
        'Reads the incident information table to pull the record for a given property.

        Try
            Dim pCursor As ICursor = Nothing
            Dim pRow As IRow = Nothing
            Dim lProp As Integer

            ' ComReleaser frees the cursor and the row when the Using block ends, including the
            ' case where a later Err.Raise throws out of it.
            Using rcRelease As New ComReleaser
                pCursor = QueryInfoTable(CType(pWkSpace, IFeatureWorkspace), sProperty, False)

                If pCursor Is Nothing Then
                    Err.Raise(10000, , "GetFIMTInfoProp, Returned cursor is nothing")
                End If

                ' The cursor is registered only after the null check; Err.Raise has already thrown
                ' when it is Nothing.
                rcRelease.ManageLifetime(pCursor)

                pRow = pCursor.NextRow()

                If pRow Is Nothing Then
                    Err.Raise(10000, "GetFIMTInfoProp", "NO row returned in query. WhereClause:" & "Property='" & sProperty & "'")
                End If

                rcRelease.ManageLifetime(pRow)

                lProp = pRow.Fields.FindField("Prop_Value")

                If lProp = -1 Then
                    Err.Raise(10000, "GetCSInfoProp", "Can't find value field:" & "Prop_Value")
                End If

                If IsDBNull(pRow.Value(lProp)) Then
                    GetFIMTInfoProp = ""
                Else
                    ' With Option Strict Off the value is converted implicitly to String, so a
                    ' numeric field value comes back as its text form.
                    GetFIMTInfoProp = pRow.Value(lProp)
                End If

            End Using

            pRow = Nothing
            pCursor = Nothing

        Catch ex As Exception
            GetFIMTInfoProp = ""
            modExtensionNETGlobals.m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Writes sValue into Prop_Value of the first existing row for sProperty, using an update
    ''' cursor. No row is ever inserted, so a property without a row gives a log entry and False. If
    ''' several rows share the same property, only the first is changed.
    ''' </summary>
    Public Function SetFIMTInfoProp(ByRef pWkSpace As IWorkspace, ByRef sProperty As String, ByRef sValue As String) As Boolean
        'Writes values to records in the information table.

        Try
            Dim pCursor As ICursor = Nothing
            Dim pRow As IRow = Nothing
            Dim lProp As Integer

            Using rcRelease As New ComReleaser
                pCursor = QueryInfoTable(CType(pWkSpace, IFeatureWorkspace), sProperty, True)

                If pCursor Is Nothing Then
                    Err.Raise(10000, , "GetFIMTInfoProp, Returned cursor is nothing")
                End If

                rcRelease.ManageLifetime(pCursor)

                pRow = pCursor.NextRow()

                If pRow Is Nothing Then
                    Err.Raise(10000, "SetFIMTInfoProp", "NO row returned in query. WhereClause:" & "Property='" & sProperty & "'")
                End If

                rcRelease.ManageLifetime(pRow)

                lProp = pRow.Fields.FindField("Prop_Value")

                If lProp = -1 Then
                    Err.Raise(10000, "SetCSInfoProp", "Can't find value field:" & "Prop_Value")
                End If

                ' The value is assigned as a String, so the field's own type decides whether the
                ' write succeeds. A conversion failure throws and gives False.
                pRow.Value(lProp) = sValue

                pRow.Store()

            End Using

            pRow = Nothing
            pCursor = Nothing

            SetFIMTInfoProp = True

        Catch ex As Exception
            modExtensionNETGlobals.m_pLog.HandleErrorNET("Extension", ex.ToString)
            SetFIMTInfoProp = False
        End Try

    End Function

    ''' <summary>
    ''' Builds the filter Property='value', doubling any single quotes; for example O'Brien becomes
    ''' Property='O''Brien'. Only Prop_Value is fetched. A missing table or a null cursor is logged
    ''' and returns Nothing, and both callers turn that Nothing into their own error.
    ''' </summary>
    Private Function QueryInfoTable(ByRef pFWKS As IFeatureWorkspace, ByRef sProperty As String, ByRef bWrite As Boolean) As ICursor
        'Opens the incident information table ( FIMT_IncidentInfo) as a ITable
        'and returns an update or search cursor depending on the bWrite boolean.
        'This is used to read and set the information like the Incident Name, Number and Unit

        Try
            Dim pTable As ITable
            Dim pQF As IQueryFilter
            Dim pCursor As ICursor = Nothing
            Dim sQuery As String

            pTable = pFWKS.OpenTable("FIMT_IncidentInfo")

            If pTable Is Nothing Then
                Err.Raise(10000, "QueryInfoTable", "Unable to find Incident Information table (FIMT_IncidentInfo) in workspace.")
            End If

            pQF = New QueryFilter
            sQuery = "Property='" & Replace(sProperty, "'", "''") & "'"
            pQF.WhereClause = sQuery
            pQF.SubFields = "Prop_Value"

            If bWrite = True Then
                ' The update cursor is non-recycling. The search cursor is recycling, which reuses
                ' one row object for every NextRow; that is enough here because the callers read
                ' only the first row.
                pCursor = pTable.Update(pQF, False)
            Else
                pCursor = pTable.Search(pQF, True)
            End If

            pTable = Nothing
            pQF = Nothing

            If pCursor Is Nothing Then
                Err.Raise(10000, "QueryInfoTable", "Unable to create Cursor. WhereClaus:" & sQuery)
            End If

            QueryInfoTable = pCursor

        Catch ex As Exception
            modExtensionNETGlobals.m_pLog.HandleErrorNET("Extension", ex.ToString)
            QueryInfoTable = Nothing
        End Try

    End Function

#End Region

#Region "Add Error Logging"

    ''' <summary>
    ''' The calling assembly's full name is read before the Try and used as the log source. If the
    ''' log handler fails, the error is shown in a message box instead of being rethrown.
    ''' </summary>
    Public Sub LogError(ByVal ErrorMsg As String)

        Dim StrAssemblyFullname As String

        'Get the calling procedure's assembly name
        StrAssemblyFullname = Reflection.Assembly.GetCallingAssembly.FullName

        Try
            'Declaration m_pLog is in modExtensionNETGlobals
            'Handle the error calling the Log class and keep track of the error as well
            modExtensionNETGlobals.m_pLog.HandleErrorNET(StrAssemblyFullname, ErrorMsg)
        Catch ex As Exception
            'If running the Handle Error function fails, show the error to the user
            Dim Msg As String = "Unable to run Error Logging" & vbCrLf & ex.ToString
            MsgBox(Msg, MsgBoxStyle.Critical, "Error Message")
        End Try
    End Sub

#End Region

#Region "Add Log Entry"

    ''' <summary>
    ''' Passes the message and the bShowLog flag to the shared log's WriteLogEntry. Any failure
    ''' there is shown to the user in a message box rather than rethrown.
    ''' </summary>
    Public Sub LogEntry(ByVal sMsg As String, Optional ByVal bShowLog As Boolean = False)

        Try
            'Declaration m_pLog is in modExtensionNETGlobals
            modExtensionNETGlobals.m_pLog.WriteLogEntry(sMsg, bShowLog)
        Catch ex As Exception
            Dim Msg As String = "Unable to create Log Entry." & vbCrLf & ex.ToString
            MsgBox(Msg, MsgBoxStyle.Critical, "Error Message")
        End Try


    End Sub

#End Region

End Module
