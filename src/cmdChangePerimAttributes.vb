' Edits the attributes of a selected fire perimeter polygon through a dialog and carries the
' perimeter's metadata and unit assignment over to a linked PerimeterSector feature. Enabled
' chains checks on the edit session, the workspace, the FirePerimeter layer and its selection.
' OnClick hands off to OpenAttributeDialog, which reads the first selected perimeter, loads
' metadata and unit assignment objects and attribute values into the form, and after confirmation
' looks up the first PerimeterSector feature whose PerimeterID equals the perimeter's OID. It then
' writes the form values to the perimeter and the metadata and assignment to both features inside
' one editor operation, aborting it if an exception is raised.
Option Compare Text

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ADF


Public NotInheritable Class cmdChangePerimAttributes : Inherits BaseCommand
    ''' <summary>
    ''' Set in OnCreate; Enabled and OpenAttributeDialog both pass it to GetFIMTLayerInfo, so each
    ''' needs OnCreate to have run first.
    ''' </summary>
    Private m_pApp As IApplication
    Private Const TOOL_NAME As String = "Change Polygon Attributes"

    Public Sub New()

        MyBase.m_caption = "Change fire polygon attributes"
        MyBase.m_message = "Change attributes of the selected FIMT fire perimeter."
        MyBase.m_toolTip = "Change Fire Polygon Attributes"
        MyBase.m_name = "FIMTEditingNET_ChgFirePolyAttrib"

        Try
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Change Polygon Attributes Invalid Bitmap")
        End Try
    End Sub

#Region "Overridden Properties and Methods of Baseclass"

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Dim blnEnabled As Boolean

            Try
                blnEnabled = True
                ' Each check runs only if every earlier one passed; an exception anywhere is
                ' logged and disables the command.
                If blnEnabled Then blnEnabled = EditInProgress(m_pApp)
                If blnEnabled Then blnEnabled = HasFimtWorkspace()
                Dim lyrInfo As clsFIMTLayerInfo
                If blnEnabled Then
                    lyrInfo = GetFIMTLayerInfo(m_pApp, "FirePerimeter")
                    If lyrInfo Is Nothing Then Return False

                    blnEnabled = (Not lyrInfo.CurrentLayer Is Nothing)
                    If blnEnabled Then blnEnabled = LayerIsEditable(lyrInfo.CurrentLayer)
                    ' Any number of selected perimeters enables the command, while
                    ' OpenAttributeDialog edits only the first of them.
                    If blnEnabled Then blnEnabled = LayerSelectionCount(lyrInfo.CurrentLayer) > 0
                End If
                lyrInfo = Nothing
                Return blnEnabled
            Catch ex As Exception
                LogError(ex.ToString)
                Return False
            End Try
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)

        If hook IsNot Nothing Then
            If TypeOf (hook) Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If

        Try
            ' The conversion happens whatever the host type; if it throws, m_pApp is cleared and
            ' the error logged.
            m_pApp = CType(hook, ESRI.ArcGIS.Framework.IApplication)
        Catch ex As Exception
            m_pApp = Nothing
            LogError(ex.ToString)
        End Try

    End Sub

    Protected Overrides Sub Finalize()
        Try
            ' Drops the application reference when the garbage collector finalizes the command.
            m_pApp = Nothing
        Catch ex As Exception

            LogError(ex.ToString)
        End Try
    End Sub


    Public Overrides Sub OnClick()
        ' OpenAttributeDialog is public, so other code can run the same edit without a click.
        OpenAttributeDialog()
    End Sub

    Public Sub OpenAttributeDialog()

        ' This is used to rollback edits if an error occurs
        Dim blnStartEdit As Boolean = False
        ' Stays Nothing until just before StartOperation, so the catch can only abort once an
        ' editor has been obtained.
        Dim pEditor As ESRI.ArcGIS.Editor.IEditor = Nothing

        Try

            ' First obtain the Incident information from the command bar validation code.
            Dim pIIncInfo As IIncidentInfo
            pIIncInfo = GetIncidentInfo()

            ' Get the incident workspace
            Dim pIncWorkspace As IWorkspace
            ' The incident workspace is later bound to the metadata and unit assignment objects
            ' and handed to the form.
            pIncWorkspace = GetFIMTWorkspace()

            ' Now get the feature layer on which you want to edit. 
            Dim pFireFeatureLayer As IFeatureLayer = Nothing

            Dim pInfo As clsFIMTLayerInfo

            pInfo = GetFIMTLayerInfo(m_pApp, "FirePerimeter")

            Dim pFeature As IFeature
            Dim pEnumIDs As IEnumIDs
            Dim pFireFeatureClass As IFeatureClass
            Dim pCurrentFireLayer As IFeatureLayer

            ' Get the first feature in the current selection set
            pFireFeatureLayer = pInfo.CurrentLayer

            ' With no current perimeter layer the method returns before any dialog is shown.
            If pFireFeatureLayer Is Nothing Then
                Exit Sub
            End If

            Dim pFSet As IFeatureSelection
            Dim pSSet As ISelectionSet
            pFSet = CType(pFireFeatureLayer, IFeatureSelection)
            pSSet = pFSet.SelectionSet
            pEnumIDs = pSSet.IDs
            ' Only the first OID of the selection set is fetched, so the edit applies to one
            ' perimeter even when several are selected.
            pFeature = pFireFeatureLayer.FeatureClass.GetFeature(pEnumIDs.Next)

            pFireFeatureClass = pFeature.Class

            ' Get the spatial reference for the fire perimeter feature class.
            Dim pPerimGeoDataset As IGeoDataset
            pPerimGeoDataset = pFireFeatureClass

            Dim pProjCoordSystem As ISpatialReference3
            pProjCoordSystem = pPerimGeoDataset.SpatialReference

            Dim pProjCoord As IProjectedCoordinateSystem2
            ' The cast gives Nothing unless the perimeter feature class uses a projected
            ' coordinate system, and the unit name is then left empty.
            pProjCoord = TryCast(pProjCoordSystem, IProjectedCoordinateSystem2)

            Dim pDistanceUnit_UnitID As String = ""
            If pProjCoord IsNot Nothing Then pDistanceUnit_UnitID = pProjCoord.CoordinateUnit.Name

            ' Get an instance of the perimeter form
            Dim dlgInstance As New frmFirePerimeterType

            ' Initialize the variables
            pCurrentFireLayer = Nothing
            Dim pQueryFireFeature As IFeature
            Dim pCursor As IFeatureCursor
            pCursor = Nothing

            Dim FireMetadata As clsFIMTMetadataNET
            Dim FireBoundMem As clsUnitAssignmentDH
            Dim pMxApp As ESRI.ArcGIS.ArcMapUI.IMxApplication
            Dim pFields As IFields

            ' Get the index for the attributes to be edited
            Dim inFieldID As Integer
            Dim inUnitFieldID As Integer
            Dim inFireName As Integer
            Dim inFireNum As Integer
            Dim inUnitID As Integer
            Dim inFireClass As Integer
            Dim inBurnCode As Integer
            Dim inBurnClass As Integer
            Dim inAcres As Integer

            Dim pFireLayerInfo As clsFIMTLayerInfo
            Dim pNewFireFeatureClass As IFeatureClass
            Dim FeatureQF As IQueryFilter

            ' Create an automatic release utility so that the cursor gets released automatically
            ' even if an error occurs AFTER this procedure successfully creates an instance
            ' of the cursor.
            Using compRel As New ComReleaser
                With dlgInstance
                    ' The metadata object is bound to the incident workspace before it reads the
                    ' feature, then given to the form for editing; the same object later saves to
                    ' both features.
                    FireMetadata = New clsFIMTMetadataNET
                    FireMetadata.IncidentWorkspace = pIncWorkspace
                    FireMetadata.GetFeatureMetaData(pFeature)
                    .FireMetadata = FireMetadata

                    FireBoundMem = New clsUnitAssignmentDH
                    ' The unit assignment object follows the same pattern: read from the perimeter
                    ' now, saved to the perimeter and sector feature after confirmation.
                    FireBoundMem.GetFeatureAssignment(pIncWorkspace, pFeature)
                    .UnitA = FireBoundMem

                    pMxApp = CType(m_pApp, ESRI.ArcGIS.ArcMapUI.IMxApplication)
                    .mMxApp = pMxApp
                    .Workspace = pIncWorkspace

                    pFields = pFeature.Fields

                    ' Indexes come from the selected feature's own fields; FindField gives -1 for
                    ' a missing field, and these indexes are used for both reading and writing.
                    inFieldID = pFields.FindField("Label")
                    inUnitFieldID = pFields.FindField("Fire_Name")
                    inFireName = pFields.FindField("Unit_ID")
                    inFireNum = pFields.FindField("Fire_Num")
                    inUnitID = pFields.FindField("UnitID")
                    inFireClass = pFields.FindField("FireClass")
                    inBurnCode = pFields.FindField("BurnCode")
                    inBurnClass = pFields.FindField("BurnClass")
                    inAcres = pFields.FindField("AutoHectares")

                    .Feature_Label = ReadAttribute(pFeature, inFieldID)
                    .FireName = ReadAttribute(pFeature, inUnitFieldID)
                    .FireUnit_ID = ReadAttribute(pFeature, inFireName)
                    .FireNumber = ReadAttribute(pFeature, inFireNum)
                    .UnitID = ReadAttribute(pFeature, inUnitID)
                    ' Empty text becomes code 0 before the Integer conversion; for a non-empty
                    ' value ReadAttribute is called twice, e.g. "3" gives 3.
                    .FireClassCode = CType(IIf(Len(ReadAttribute(pFeature, inFireClass)) > 0, ReadAttribute(pFeature, inFireClass), 0), Integer)


                    ' display pre-determined value and disable field
                    .cmbFireClass.Enabled = False

                    .BurnCode = CType(IIf(Len(ReadAttribute(pFeature, inBurnCode)) > 0, ReadAttribute(pFeature, inBurnCode), 0), Integer)
                    .BurnClassCode = CType(IIf(Len(ReadAttribute(pFeature, inBurnClass)) > 0, ReadAttribute(pFeature, inBurnClass), 0), Integer)
                    Dim FireSizeDBL As Double
                    ' The stored area is scaled by 10000 and formatted with the Meter unit, e.g.
                    ' 2.5 becomes 25000; a hectare is 10000 square metres.
                    FireSizeDBL = CType(ReadAttribute(pFeature, inAcres), Double) * 10000
                    Dim FireSizeStr As String
                    FireSizeStr = GetPolySizeString(FireSizeDBL, "Meter")
                    .PolySize = FireSizeStr

                    .mCreateNewFeature = False

                    .ShowDialog()
                    ' Cancelling leaves with no edits; blnStartEdit is still False here, so no
                    ' operation is stopped and the form is disposed before returning.
                    If .Cancelled Then
                        If blnStartEdit Then pEditor.StopOperation(TOOL_NAME)
                        .Dispose()
                        Exit Sub
                    End If

                End With

                '-----------------------------------------------------
                ' Retrieve another feature with the same ID and change it...
                pFireLayerInfo = New clsFIMTLayerInfo
                ' Obtain the "PerimeterSector" layer
                pFireLayerInfo = GetFIMTLayerInfo(pMxApp, "PerimeterSector")

                ' Get the "PerimeterSector" currentlayer of the layerinfo object.
                If pFireLayerInfo IsNot Nothing Then pCurrentFireLayer = pFireLayerInfo.CurrentLayer

                pQueryFireFeature = Nothing
                ' Without a PerimeterSector layer pQueryFireFeature stays Nothing and only the
                ' perimeter feature is updated.
                If pCurrentFireLayer IsNot Nothing Then
                ' Get the feature class of the current layer.
                pNewFireFeatureClass = pCurrentFireLayer.FeatureClass

                ' Create a query filter to get all the features with the same ID
                FeatureQF = New QueryFilter
                ' Links sector features by the perimeter's object ID, e.g. OID 17 gives
                ' "PerimeterID=17"; only the first match is read and later stored.
                FeatureQF.WhereClause = "PerimeterID=" & pFeature.OID

                pCursor = pNewFireFeatureClass.Search(FeatureQF, False)
                compRel.ManageLifetime(pCursor)

                pQueryFireFeature = pCursor.NextFeature
                End If

                blnStartEdit = False

                ' Always start edit with GetEditor.StartOperation unless you are
                ' editing multiple features in a loop
                pEditor = GetEditor()
                pEditor.StartOperation()
                ' Set right after StartOperation so that from here until StopOperation the catch
                ' aborts the open operation.
                blnStartEdit = True
                With dlgInstance
                    ' Make changes to the perimeter feature
                    StoreAttribute(pFeature, inFieldID, .Feature_Label)
                    StoreAttribute(pFeature, inUnitFieldID, .FireName)
                    StoreAttribute(pFeature, inFireName, .FireUnit_ID)
                    StoreAttribute(pFeature, inFireNum, .FireNumber)
                    StoreAttribute(pFeature, inUnitID, .UnitID)
                    StoreAttribute(pFeature, inFireClass, .FireClassCode)
                    StoreAttribute(pFeature, inBurnCode, .BurnCode)
                    StoreAttribute(pFeature, inBurnClass, .BurnClassCode)

                    ' The sector feature receives the same metadata and unit assignment as the
                    ' perimeter, but none of the attribute values.
                    FireMetadata.SaveMetadata(pFeature)

                    If Not pQueryFireFeature Is Nothing Then
                        FireMetadata.SaveMetadata(pQueryFireFeature)
                    End If

                    FireBoundMem.SaveFeatureAssignment(pFeature)

                    If Not pQueryFireFeature Is Nothing Then
                        FireBoundMem.SaveFeatureAssignment(pQueryFireFeature)
                    End If

                    pFeature.Store()

                    If Not pQueryFireFeature Is Nothing Then
                        pQueryFireFeature.Store()
                    End If

                End With
                ' Always stop edit with GetEditor.StopOperation
                pEditor.StopOperation(TOOL_NAME)
                blnStartEdit = False
            End Using
            ' On the success path the form is disposed here, after the Using block has released
            ' the cursor.
            dlgInstance.Dispose()

            pEditor = Nothing
            pQueryFireFeature = Nothing
            pCurrentFireLayer = Nothing
            pFireFeatureLayer = Nothing
            pFireLayerInfo = Nothing
            pNewFireFeatureClass = Nothing
            FeatureQF = Nothing
            pFields = Nothing
            pMxApp = Nothing
            dlgInstance = Nothing
            FireBoundMem = Nothing
            FireMetadata = Nothing
            pProjCoord = Nothing
            pFeature = Nothing
            pEnumIDs = Nothing
            pSSet = Nothing
            pFSet = Nothing
            pInfo = Nothing
            pIIncInfo = Nothing
            pIncWorkspace = Nothing
            pMxApp = Nothing

        Catch ex As Exception
            ' Aborts only while an operation is open; errors before StartOperation, such as a
            ' failed lookup or conversion, are only logged.
            If blnStartEdit Then

                If Not pEditor Is Nothing Then
                    pEditor.AbortOperation()
                End If

            End If
            LogError(ex.ToString)
        End Try


    End Sub

#End Region

End Class
