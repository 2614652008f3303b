' Helpers for an ArcMap extension that look up incident layer and field settings, test feature
' layers and the map's current selection, and build the incident's layers in the map. Layer and
' field settings come from the object returned by GetIncidentInfo. Its LayerDict maps keys to
' clsFIMTLayerInfo entries, which hold current and history class names, a layer file name and an
' add order. LoadFIMTlayers builds a nested group of current, history and extra annotation layers
' through CreateFIMTLayer and AddNonFIMTAnnoLayers, while VerifyFIMTLayers uses FindFIMTLayer to
' reuse existing map layers and creates only the missing ones. Both store the resulting layers
' back on the clsFIMTLayerInfo entries, and every routine logs exceptions through m_pLog instead
' of rethrowing.
Option Compare Text

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geometry

Public Module modCom_Mx

    ''' <summary>
    ''' Returns the clsFIMTLayerInfo stored under LayerKey, or Nothing when the key is absent, the
    ''' dictionary is Nothing, or no incident info exists; in that last case it also calls
    ''' Debugger.Break before returning Nothing.
    ''' </summary>
    Public Function GetFIMTLayerInfo(ByRef MXApp As IMxApplication, ByRef LayerKey As String) As clsFIMTLayerInfo
        Try

            Dim pFIMTLayerInfo As clsFIMTLayerInfo = Nothing
            Dim pFIMTInfo As IIncidentInfo = GetIncidentInfo()
            If pFIMTInfo IsNot Nothing Then
                Dim pLayerDict As Dictionary(Of String, clsFIMTLayerInfo) = pFIMTInfo.LayerDict
                If pLayerDict IsNot Nothing Then
                    If pLayerDict.ContainsKey(LayerKey) Then
                        pFIMTLayerInfo = pLayerDict(LayerKey)
                    End If
                End If
            Else
                Debugger.Break()
            End If

            Return pFIMTLayerInfo
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Looks FieldKey up in the incident's ListDictionary of field settings; a missing key gives
    ''' Nothing, and a Nothing dictionary is written to the log before Nothing is returned.
    ''' </summary>
    Public Function GetFIMTFieldInfo(ByRef MXApp As IMxApplication, ByRef FieldKey As String) As clsFIMTFieldInfo
        Try

            Dim pFIMTFieldInfo As clsFIMTFieldInfo = Nothing
            Dim pFIMTInfo As IIncidentInfo = GetIncidentInfo()
            Dim pFieldDict As Collections.Specialized.ListDictionary = pFIMTInfo.FieldDict

            If pFieldDict Is Nothing Then
                m_pLog.WriteLogEntry("modCom_Mx.GetFIMTFieldInfo, pFieldDict is NULL", False)
                Return Nothing
            Else
                If pFieldDict.Contains(FieldKey) Then
                    pFIMTFieldInfo = pFieldDict.Item(FieldKey)
                End If
            End If

            Return pFIMTFieldInfo
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' True only when the layer has a feature class that reports at least one feature;
    ''' FeatureCount(Nothing) counts every row with no filter. A missing layer, a class that cannot
    ''' be read or a failing count all give False.
    ''' </summary>
    Public Function LayerHasFeatures(ByRef FeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer) As Boolean
        Try

            If FeatureLayer Is Nothing Then Return False

            Dim FCLayer As IFeatureClass
            ' Reading FeatureClass can throw when the layer's data source is broken, so it is
            ' caught separately and logged as a plain entry rather than through the general error
            ' handler.
            Try
                FCLayer = FeatureLayer.FeatureClass
            Catch ex As Exception
                m_pLog.WriteLogEntry("Layer Has Features exception: " & ex.ToString, False)
                Return False
            End Try
            If FCLayer IsNot Nothing Then
                Try
                    Return FCLayer.FeatureCount(Nothing) > 0
                Catch ex As Exception
                    m_pLog.WriteLogEntry("Layer Has Features exception: " & ex.ToString, False)
                    Return False
                End Try
            End If
            Return False
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Counts the layer's selected features through its IFeatureSelection. Any failure is logged
    ''' and yields 0, since Nothing converts to zero for an Integer return.
    ''' </summary>
    Public Function LayerSelectionCount(ByRef FeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer) As Integer
        Try

            Dim pSelLayer As IFeatureSelection = FeatureLayer
            If pSelLayer Is Nothing Then Return 0
            Return pSelLayer.SelectionSet.Count
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A layer counts as editable when its feature class exists and that class's workspace is in an
    ''' open edit session, as decided by FCIsEditable.
    ''' </summary>
    Public Function LayerIsEditable(ByRef MapLayer As ESRI.ArcGIS.Carto.IFeatureLayer) As Boolean
        Try

            Dim tFC As IFeatureClass = MapLayer.FeatureClass
            If tFC Is Nothing Then Return False

            Return FCIsEditable(tFC)
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Walks from the class to its dataset and then its workspace, and reports
    ''' IWorkspaceEdit.IsBeingEdited. If the workspace object does not implement IWorkspaceEdit the
    ''' cast throws, and the catch turns that into False.
    ''' </summary>
    Public Function FCIsEditable(ByRef FeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass) As Boolean
        Try

            If FeatureClass Is Nothing Then Return False

            Dim pDataset As IDataset = FeatureClass
            If pDataset Is Nothing Then Return False

            Dim pWorkspace As IWorkspaceEdit = pDataset.Workspace
            If pWorkspace Is Nothing Then Return False

            Return pWorkspace.IsBeingEdited

        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True when every selected feature in the focus map whose shape is not Nothing has the
    ''' geometry type iGeomType; features without a shape are skipped and an empty selection gives
    ''' True. For example, with the polygon type requested, a selection of two polygons and one
    ''' point returns False once the point is reached.
    ''' </summary>
    Public Function IsRightFeatureType(ByRef pMXApp As IMxApplication, ByRef iGeomType As Short) As Boolean

        Try

            Dim bRightGeom As Boolean = True
            Dim pFeatureSelection As IEnumFeature
            Dim pGeometry As ESRI.ArcGIS.Geometry.IGeometry

            Dim pMap As IMap = GetFocusMap(pMXApp)
            Dim pSelection As ISelection = pMap.FeatureSelection
            pFeatureSelection = pSelection

            ' Reset puts the selection enumerator back at its start, so the whole selection is
            ' scanned even if the same enumerator was advanced elsewhere.
            pFeatureSelection.Reset()
            Dim pFeature As IFeature = pFeatureSelection.Next
            Do While pFeature IsNot Nothing
                pGeometry = pFeature.Shape
                If pGeometry IsNot Nothing Then
                    ' The empty first Case accepts a matching type; any other type clears the flag
                    ' and ends the scan at the first mismatch.
                    Select Case pGeometry.GeometryType
                        Case iGeomType
                        Case Else
                            bRightGeom = False
                            Exit Do
                    End Select
                End If
                pFeature = pFeatureSelection.Next
            Loop

            Return bRightGeom

        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Counts point-shaped features in the focus map's selection and checks the count against
    ''' nMaxNumPoints, where a value below 1 means no upper limit. Features of other geometry types
    ''' are ignored, not rejected.
    ''' </summary>
    Public Function SelectionHasPoints(ByRef nMaxNumPoints As Integer, ByVal pMXApp As IMxApplication) As Boolean
        Try

            Dim iNumPoints As Integer = 0
            Dim bHasPoints As Boolean

            Dim pFeatureSelection As IEnumFeature
            Dim pGeometry As ESRI.ArcGIS.Geometry.IGeometry
            Dim pMap As IMap = GetFocusMap(pMXApp)
            Dim pSelection As ISelection = pMap.FeatureSelection
            pFeatureSelection = pSelection
            pFeatureSelection.Reset()
            Dim pFeature As IFeature = pFeatureSelection.Next
            Do While pFeature IsNot Nothing
                pGeometry = pFeature.Shape
                If pGeometry IsNot Nothing Then
                    If pGeometry.GeometryType = esriGeometryType.esriGeometryPoint Then
                        iNumPoints = iNumPoints + 1
                    End If
                End If

                pFeature = pFeatureSelection.Next
            Loop

            ' Traced outcomes: no points gives False; a limit of 0 with 5 points gives True; a
            ' limit of 3 with 2 points gives True; a limit of 2 with 3 points gives False. Both
            ' inner branches give False when the count is over the limit.
            If iNumPoints > 0 Then
                If nMaxNumPoints < 1 Then
                    bHasPoints = True
                Else
                    If iNumPoints <= nMaxNumPoints Then
                        bHasPoints = True
                    Else
                        If nMaxNumPoints > 1 Then
                            bHasPoints = False
                        Else
                            bHasPoints = False
                        End If
                    End If
                End If
            Else
                bHasPoints = False
            End If

            Return bHasPoints

        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' True only when the focus map's selection holds exactly one point feature; any number of
    ''' non-point features may be selected alongside it. Two points give False, as does none,
    ''' because the flag is set by any point and the count decides.
    ''' </summary>
    Public Function SelectionHasOnePoint(ByVal pMXApp As IMxApplication) As Boolean
        Try

            Dim bHasOnePoint As Boolean = False
            Dim iNumPoints As Integer = 0
            Dim pFeatureSelection As IEnumFeature
            Dim pGeometry As ESRI.ArcGIS.Geometry.IGeometry

            Dim pMap As IMap = GetFocusMap(pMXApp)
            Dim pSelection As ISelection = pMap.FeatureSelection
            pFeatureSelection = pSelection
            pFeatureSelection.Reset()

            Dim pFeature As IFeature = pFeatureSelection.Next
            Do While pFeature IsNot Nothing
                pGeometry = pFeature.Shape
                If pGeometry IsNot Nothing Then
                    If pGeometry.GeometryType = esriGeometryType.esriGeometryPoint Then
                        bHasOnePoint = True
                        iNumPoints = iNumPoints + 1
                    End If
                End If
                pFeature = pFeatureSelection.Next
            Loop

            If iNumPoints = 1 And bHasOnePoint Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
            ' Nothing converts to False for the Boolean return.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Builds one group layer named after the incident and adds it to pMap. It holds, in this
    ''' order, the "Other Annotation" group, an "Incident" group of current-class layers that stay
    ''' selectable, and a "History" group of history-class layers that cannot be selected. Each
    ''' layer that opens is stored on its clsFIMTLayerInfo entry as CurrentLayer or
    ''' CurrentHistLayer. Layer files are taken from the Layers subfolder of the resource folder.
    ''' </summary>
    Public Sub LoadFIMTlayers(ByRef pMXApp As IMxApplication, ByRef pWksp As IWorkspace, ByRef sIncidentName As String, ByRef pFIMTInfo As IIncidentInfo, ByRef pMap As IMap)
        Try
            Dim pCurrentLayer As IFeatureLayer
            Dim pLayer As ILayer = Nothing
            Dim pFClayer As IFeatureLayer = Nothing
            Dim pFIMTGrpLayer As IGroupLayer = Nothing
            Dim pCurrGrpLayer As IGroupLayer = Nothing
            Dim pHistGrpLayer As IGroupLayer = Nothing
            Dim pMouseCursor As IMouseCursor
            pMouseCursor = New MouseCursor
            pMouseCursor.SetCursor(2)

            Dim pFIMTLayerInfo As clsFIMTLayerInfo
            Dim pIncidentInfo As IIncidentInfo = GetIncidentInfo()
            Dim pLayerDict As Dictionary(Of String, clsFIMTLayerInfo) = pIncidentInfo.LayerDict

            'create a new group layer to hold the incident name
            pFIMTGrpLayer = New GroupLayer
            pFIMTGrpLayer.Name = sIncidentName

            'create a new group layer, "incident", for FIMT defined incident features
            pCurrGrpLayer = New GroupLayer
            pCurrGrpLayer.Name = "Incident"

            'create a new group layer, "history", for history level data
            pHistGrpLayer = New GroupLayer
            pHistGrpLayer.Name = "History"

            ' Annotation classes in the workspace that are not named in the layer dictionary go in
            ' first, as their own subgroup.
            pFIMTGrpLayer.Add(AddNonFIMTAnnoLayers(pWksp, pLayerDict, True, False))

            Dim pKeys As ICollection = pLayerDict.Keys
            Dim iLayerNumber As Short = CShort(pKeys.Count)
            Dim pKeyEnum As IEnumerator = pKeys.GetEnumerator
            Dim pLayerEnum As IEnumerator = pKeys.GetEnumerator
            Dim pydict As Object

            ' The outer loop only counts passes, one per key, while iLayerNumber steps down from
            ' the key count to 1. Each pass scans all keys and adds the layers whose LayerAddOrder
            ' equals iLayerNumber. With three keys ordered 1, 2 and 3, order 3 is added first and
            ' order 1 last. Entries whose order lies outside 1 to the key count are never added,
            ' and entries sharing an order are added in key order.
            Do While pKeyEnum.MoveNext
                Do While pLayerEnum.MoveNext
                    pydict = pLayerEnum.Current
                    pFIMTLayerInfo = pLayerDict(CStr(pydict))

                    If pFIMTLayerInfo.LayerAddOrder = iLayerNumber Then
                        'load these layers only (if they exist) for current layers
                        pLayer = CreateFIMTLayer(pWksp, pFIMTLayerInfo.ClassName, modResources.ResourceFolder & "Layers\" & pFIMTLayerInfo.LayerFileName)
                        ' A class that cannot be opened yields Nothing and is skipped; Continue Do
                        ' moves to the next key of the inner loop.
                        If pLayer Is Nothing Then Continue Do
                        pFClayer = pLayer
                        pFClayer.Selectable = True

                        'turn the current layer off, so the history layer will draw
                        pLayer.Visible = pydict <> "AnnoBreaks"

                        pCurrentLayer = pLayer
                        pFIMTLayerInfo.CurrentLayer = pCurrentLayer

                        'always add to the currents group layer
                        pCurrGrpLayer.Add(pLayer)

                    End If
                Loop

                ' Rewinding the inner enumerator lets the next pass rescan every key.
                pLayerEnum.Reset()
                iLayerNumber = iLayerNumber - 1
            Loop

            pKeyEnum.Reset()
            pLayerEnum.Reset()

            pCurrGrpLayer.Visible = True
            pFIMTGrpLayer.Add(pCurrGrpLayer)

            ' The second pair of loops repeats the same descending-order scan for the history
            ' classes, reusing each entry's layer file for symbology.
            iLayerNumber = CShort(pKeys.Count)

            Do While pKeyEnum.MoveNext
                Do While pLayerEnum.MoveNext
                    pydict = pLayerEnum.Current
                    pFIMTLayerInfo = pLayerDict(CStr(pydict))

                    If pFIMTLayerInfo.LayerAddOrder = iLayerNumber Then
                        'load these layers only (if they exist) for HISTORY layers
                        pLayer = CreateFIMTLayer(pWksp, pFIMTLayerInfo.HistoryClassName, modResources.ResourceFolder & "Layers\" & pFIMTLayerInfo.LayerFileName)
                        If pLayer Is Nothing Then Continue Do
                        pFClayer = pLayer
                        pFClayer.Selectable = False
                        pLayer.Visible = True

                        pCurrentLayer = pLayer
                        pFIMTLayerInfo.CurrentHistLayer = pCurrentLayer
                        pHistGrpLayer.Add(pLayer)

                    End If
                Loop

                pLayerEnum.Reset()
                iLayerNumber = iLayerNumber - 1
            Loop

            ' History layers are each set visible, but their group starts hidden and collapsed, so
            ' they draw only once the group is switched on.
            pHistGrpLayer.Visible = False
            pHistGrpLayer.Expanded = False
            pFIMTGrpLayer.Add(pHistGrpLayer)

            pFIMTGrpLayer.Visible = True
            ' The finished group goes into the map as a single top-level layer.
            pMap.AddLayer(pFIMTGrpLayer)

            pFIMTGrpLayer = Nothing
            pHistGrpLayer = Nothing
            pCurrGrpLayer = Nothing
            pLayer = Nothing

        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Collects every annotation feature class in the workspace, at top level and one level inside
    ''' feature datasets, whose name matches neither a current nor a history class in pLayerDict.
    ''' Each one is opened as an annotation layer under a group named "Other Annotation", with show
    ''' and expand setting the group's visibility and expanded state. When the workspace lists no
    ''' datasets, the loop body never runs and Nothing is returned.
    ''' </summary>
    Private Function AddNonFIMTAnnoLayers(ByRef pWksp As IWorkspace, ByRef pLayerDict As Dictionary(Of String, clsFIMTLayerInfo), ByVal show As Boolean, ByVal expand As Boolean) As IGroupLayer
        ' this function adds any annotation layers not in the FIMT schema to the map doc
        Try

            Dim pGrpLayer As IGroupLayer = Nothing
            pGrpLayer = New GroupLayer
            Dim pGroupLayer As GroupLayer = Nothing
            pGrpLayer.Name = "Other Annotation"
            pGrpLayer.Visible = show
            pGrpLayer.Expanded = expand
            Dim pEnumDataset As IEnumDataset = pWksp.Datasets(esriDatasetType.esriDTAny)
            Dim pDataset As IDataset = pEnumDataset.Next
            Dim pFDOFactory As IFDOGraphicsLayerFactory = Nothing
            Dim pFcLayer As IFeatureLayer = Nothing
            Dim pCompositeLayer2 As ICompositeLayer2 = Nothing

            Dim pLayer As ILayer = Nothing

            Do While pDataset IsNot Nothing
                If pDataset.Type = ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTFeatureClass Then
                    Dim pFc As IFeatureClass = pDataset
                    If pFc.FeatureType = esriFeatureType.esriFTAnnotation Then
                        ' The class name is matched against the schema class names, and the same
                        ' name opens the layer below.
                        If Not IsFIMTLayer(pDataset.Name, pLayerDict) Then
                            pFDOFactory = New FDOGraphicsLayerFactory
                            pFcLayer = pFDOFactory.OpenGraphicsLayer(pWksp, Nothing, pDataset.Name)
                            pFcLayer.Visible = True
                            pCompositeLayer2 = pFcLayer
                            pCompositeLayer2.Expanded = False
                            pLayer = pFcLayer
                            pGrpLayer.Add(pLayer)
                        End If
                    End If
                ElseIf pDataset.Type = esriDatasetType.esriDTFeatureDataset Then
                    ' Feature datasets are opened one level down through Subsets, and their
                    ' feature classes pass the same annotation and name tests.
                    Dim pFeatDataset As IFeatureDataset = pDataset
                    Dim pEnumSubset As IEnumDataset = pFeatDataset.Subsets
                    Dim pSubDataset As IDataset = pEnumSubset.Next
                    Do While pSubDataset IsNot Nothing
                        If pSubDataset.Type = esriDatasetType.esriDTFeatureClass Then
                            Dim pFc As IFeatureClass = pSubDataset
                            If pFc.FeatureType = esriFeatureType.esriFTAnnotation Then
                                If Not IsFIMTLayer(pSubDataset.Name, pLayerDict) Then
                                    pFDOFactory = New FDOGraphicsLayerFactory
                                    pFcLayer = pFDOFactory.OpenGraphicsLayer(pWksp, Nothing, pSubDataset.Name)
                                    pFcLayer.Visible = True
                                    pCompositeLayer2 = pFcLayer
                                    pCompositeLayer2.Expanded = False
                                    pLayer = pFcLayer
                                    pGrpLayer.Add(pLayer)
                                End If
                            End If
                        End If
                        pSubDataset = pEnumSubset.Next
                    Loop
                End If
                pDataset = pEnumDataset.Next
                ' This is the reference that is returned, and it is set on each pass to the same
                ' group as pGrpLayer, so clearing pGrpLayer below does not lose the group.
                pGroupLayer = pGrpLayer
            Loop

            pFcLayer = Nothing
            pFDOFactory = Nothing
            pGrpLayer = Nothing
            pCompositeLayer2 = Nothing

            Return pGroupLayer

        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Opens sClassName in the workspace and wraps it in a layer. A simple class takes its
    ''' symbology from sLayerFile when that file exists, and otherwise gets a plain feature layer;
    ''' an annotation class is opened through the FDO graphics layer factory. In every case the
    ''' layer is then pointed at the opened class and named after its alias. Any failure, including
    ''' a missing class, is logged and gives Nothing.
    ''' </summary>
    Public Function CreateFIMTLayer(ByRef pWksp As IWorkspace, ByRef sClassName As String, ByRef sLayerFile As String) As ILayer

        Try

            Dim pFIMMapLayer As IFeatureLayer = Nothing
            Dim pFeatureWorkspace As IFeatureWorkspace = pWksp
            Dim pFClass As IFeatureClass = pFeatureWorkspace.OpenFeatureClass(sClassName)
            If pFClass Is Nothing Then
                ' Err.Raise throws here, so control goes straight to the catch, which logs the
                ' error and returns Nothing.
                Err.Raise(10000, "CreateFIMTLayer", "Can't find feature class named: " & sClassName & " in workspace: " & pWksp.PathName)
            End If

            'create a feature layer with the FIMT feature class
            Dim pLegendGroup As ILegendGroup = New LegendGroup
            Dim pFile As New System.IO.FileInfo(sLayerFile)
            Dim pFDOFac As IFDOGraphicsLayerFactory
            Dim pCompositeLayer2 As ICompositeLayer2 = Nothing
            If pFClass.FeatureType() = esriFeatureType.esriFTSimple Then

                If pFile.Exists Then
                    Dim pGxLayer As IGxLayer = New GxLayer
                    Dim pGxFile As IGxFile = pGxLayer
                    pGxFile.Path = sLayerFile

                    pFIMMapLayer = pGxLayer.Layer
                    pLegendGroup = CType(pFIMMapLayer, ILegendInfo).LegendGroup(0)
                    pLegendGroup.Visible = False
                Else
                    pFIMMapLayer = New FeatureLayer
                    ' A layer gets its renderer, and so its legend, from its class.
                    pFIMMapLayer.FeatureClass = pFClass
                    pLegendGroup = CType(pFIMMapLayer, ILegendInfo).LegendGroup(0)
                    pLegendGroup.Visible = False
                End If

            ElseIf pFClass.FeatureType() = esriFeatureType.esriFTAnnotation Then

                pFDOFac = New FDOGraphicsLayerFactory
                pFIMMapLayer = pFDOFac.OpenGraphicsLayer(pFeatureWorkspace, Nothing, sClassName)
                pFIMMapLayer.Visible = True
                pCompositeLayer2 = pFIMMapLayer
                pCompositeLayer2.Expanded = False

            End If
            ' This replaces any data source that came with a layer file. Feature types other than
            ' simple and annotation leave pFIMMapLayer as Nothing, so this line throws and the
            ' catch returns Nothing.
            pFIMMapLayer.FeatureClass = pFClass
            pFIMMapLayer.Name = pFClass.AliasName
            pCompositeLayer2 = Nothing

            Return pFIMMapLayer

        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' For each layer dictionary entry, looks for a map layer showing its current class, and
    ''' another showing its history class, from the incident workspace. A missing layer is created
    ''' and added at the top level of pMap, not inside the incident group. The layer found or
    ''' created, or Nothing if creation failed, replaces the entry's CurrentLayer or
    ''' CurrentHistLayer.
    ''' </summary>
    Public Sub VerifyFIMTLayers(ByRef pMXApp As IMxApplication, ByRef pWksp As IWorkspace, ByRef pMap As IMap)
        Try
            Dim pLayer As ILayer = Nothing
            Dim pFIMTInfo As IIncidentInfo = GetIncidentInfo()
            Dim pLayerDict As Dictionary(Of String, clsFIMTLayerInfo) = pFIMTInfo.LayerDict
            Dim pKeys As ICollection = pLayerDict.Keys
            Dim pLayerEnum As IEnumerator = pKeys.GetEnumerator
            Dim pydict As Object
            Dim pFIMTLayerInfo As clsFIMTLayerInfo

            While pLayerEnum.MoveNext
                pydict = pLayerEnum.Current
                pFIMTLayerInfo = pLayerDict(CStr(pydict))

                ' make sure the current layer exists
                pLayer = FindFIMTLayer(pMap, pFIMTLayerInfo.ClassName, pFIMTInfo.IncidentWorkspace)
                If pLayer Is Nothing Then
                    pLayer = CreateFIMTLayer(pWksp, pFIMTLayerInfo.ClassName, modResources.ResourceFolder & "Layers\" & pFIMTLayerInfo.LayerFileName)
                    If pLayer IsNot Nothing Then pMap.AddLayer(pLayer)
                End If
                pFIMTLayerInfo.CurrentLayer = pLayer

                ' make sure the history layer exists
                pLayer = FindFIMTLayer(pMap, pFIMTLayerInfo.HistoryClassName, pFIMTInfo.IncidentWorkspace)
                If pLayer Is Nothing Then
                    pLayer = CreateFIMTLayer(pWksp, pFIMTLayerInfo.HistoryClassName, modResources.ResourceFolder & "Layers\" & pFIMTLayerInfo.LayerFileName)
                    If pLayer IsNot Nothing Then pMap.AddLayer(pLayer)
                End If
                pFIMTLayerInfo.CurrentHistLayer = pLayer

            End While
            pLayer = Nothing
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Searches all layers of pMap, including those nested in group layers because the recursive
    ''' flag is True. It looks for a feature layer whose dataset name equals ClassName, ignoring
    ''' case and surrounding spaces, and whose workspace is the very same object as pIncidentWS. The
    ''' first match is returned; no match or an empty map gives Nothing.
    ''' </summary>
    Public Function FindFIMTLayer(ByRef pMap As IMap, ByRef ClassName As String, ByRef pIncidentWS As IWorkspace) As IFeatureLayer
        Try
            Dim pFIMTFeatLayer As IFeatureLayer = Nothing

            If pMap.LayerCount > 0 Then

                Dim pLayer As ILayer
                Dim pEnumLayer As IEnumLayer
                Dim tFC As IFeatureClass
                Dim pDataset As IDataset
                Dim pUID As New UID
                ' The enumeration is limited to layers implementing the interface this UID
                ' identifies.
                pUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
                pEnumLayer = pMap.Layers(pUID, True)
                pEnumLayer.Reset()
                pLayer = pEnumLayer.Next
                Do While pLayer IsNot Nothing
                    If TypeOf pLayer Is IFeatureLayer Then
                        pFIMTFeatLayer = pLayer
                        tFC = pFIMTFeatLayer.FeatureClass
                        pDataset = tFC
                        ' Is compares object identity, so a layer on the same data opened through
                        ' a different workspace object does not match.
                        If Not pDataset Is Nothing AndAlso Trim(UCase(pDataset.Name)) = Trim(UCase(ClassName)) AndAlso pDataset.Workspace Is pIncidentWS Then
                            Exit Do
                        End If
                    End If
                    pLayer = pEnumLayer.Next
                Loop
                ' Exit Do leaves pLayer set on a match; reaching the end leaves it Nothing, and
                ' this clears the last non-matching candidate held in pFIMTFeatLayer.
                If pLayer Is Nothing Then pFIMTFeatLayer = Nothing

            Else
                pFIMTFeatLayer = Nothing
            End If
            Return pFIMTFeatLayer

        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' True when strLayName matches, ignoring case, the current or history class name of any entry
    ''' in pLayerDict; the scan stops at the first match, and an empty dictionary gives False.
    ''' </summary>
    Private Function IsFIMTLayer(ByRef strLayName As String, ByRef pLayerDict As Dictionary(Of String, clsFIMTLayerInfo)) As Boolean
        Try
            Dim bIsFIMTLayer As Boolean = False
            Dim pKeys As ICollection = pLayerDict.Keys
            Dim pLayerEnum As IEnumerator = pKeys.GetEnumerator
            Dim pydict As Object
            Dim pFIMTLayerInfo As clsFIMTLayerInfo
            While pLayerEnum.MoveNext
                pydict = pLayerEnum.Current
                pFIMTLayerInfo = pLayerDict(CStr(pydict))
                If UCase(pFIMTLayerInfo.ClassName) = UCase(strLayName) Or UCase(pFIMTLayerInfo.HistoryClassName) = UCase(strLayName) Then
                    bIsFIMTLayer = True
                    Exit While
                End If
            End While
            Return bIsFIMTLayer
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
            Return Nothing
        End Try
    End Function

End Module
