' Restyles the incident layers of an ArcMap document from a dialog. The layer dictionary passed in
' fills a checked list with the simple-feature current and historical layers, and the size and
' style buttons then scale marker sizes, line widths and label text, or set bold labels, on the
' checked layers only. Each of those buttons runs a Change routine, which collects the checked
' layers with GetCheckedLayers and walks them. Each layer's renderer symbols or first label class
' go to a Scale routine, and RefreshMap then redraws the map and marks the document changed. The
' symbol-set buttons instead copy renderers from layer files onto every layer in the dictionary,
' and the remove button drops unused unique values from geodatabase layers in the focus map.
' SetMxApp and LayerDict must be set before any button is used, and Option Compare Text makes the
' = comparisons of strings in this file ignore case.
Option Compare Text

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.System
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports VB = Microsoft.VisualBasic

Friend Class frmIncidentSymbols
    Inherits System.Windows.Forms.Form
    Private Event ApplyColor(ByRef UseColor As Boolean, ByRef Points As Boolean, ByRef Lines As Boolean, ByRef Perimeter As Boolean)
    Private Event ApplySymbolProps(ByRef dMarkerSize As Double, ByRef dTextSize As Double, ByRef bBold As Boolean, ByRef Points As Boolean, ByRef Lines As Boolean, ByRef Perimeter As Boolean)
    ''' <summary>
    ''' Running product of every Larger and Smaller factor applied to markers since the last symbol
    ''' set was loaded, kept so Reset can divide it back out. It is one value for the whole dialog,
    ''' so Reset restores a layer only if that layer was checked for every earlier change.
    ''' </summary>
    Private _markerMultiplier As Double = 1.0
    ''' <summary>
    ''' The setter also rewrites lblMarkerSize as a whole percent, so after two Larger clicks (1.0 ×
    ''' 1.1 × 1.1 = 1.21) the label reads about 121 percent; assign through the property, not the
    ''' field, to keep the label in step.
    ''' </summary>
    Private Property MarkerMultiplier() As Double
        Get
            Return _markerMultiplier
        End Get
        Set(ByVal value As Double)
            _markerMultiplier = value
            lblMarkerSize.Text = String.Format("Marker Size: {0:P0}", value)
        End Set
    End Property
    ''' <summary>
    ''' Running product of label size factors, used the same way as the marker total, except that
    ''' loading a symbol set leaves it: a set replaces only the renderers, not the labels.
    ''' </summary>
    Private _labelMultiplier As Double = 1.0
    ''' <summary>
    ''' Like MarkerMultiplier, the setter keeps lblLabelSize showing the running total as a whole
    ''' percent.
    ''' </summary>
    Private Property LabelMultiplier() As Double
        Get
            Return _labelMultiplier
        End Get
        Set(ByVal value As Double)
            _labelMultiplier = value
            lblLabelSize.Text = String.Format("Label Size: {0:P0}", value)
        End Set
    End Property
    ''' <summary>
    ''' Running product of the line width factors applied to checked polyline layers; the line Reset
    ''' divides it back out, and LoadSymbols sets it to 1 because the new renderers bring their own
    ''' widths.
    ''' </summary>
    Private _lineMultiplier As Double = 1.0
    Private Property LineMultiplier() As Double
        Get
            Return _lineMultiplier
        End Get
        Set(ByVal value As Double)
            _lineMultiplier = value
            lblLineSize.Text = String.Format("Line Size: {0:P0}", value)
        End Set
    End Property
    ''' <summary>
    ''' Application whose document is redrawn, marked changed and searched for unused symbols; it
    ''' arrives only through SetMxApp, and if it was never set, each routine that reads it ends in
    ''' its Catch and only logs.
    ''' </summary>
    Private MXApp As ESRI.ArcGIS.ArcMapUI.IMxApplication
    Private incCancelled As Boolean

    Friend WriteOnly Property SetMxApp() As ESRI.ArcGIS.ArcMapUI.IMxApplication
        Set(ByVal Value As ESRI.ArcGIS.ArcMapUI.IMxApplication)
            MXApp = Value
        End Set
    End Property
    Friend ReadOnly Property Cancelled() As Boolean
        Get
            Cancelled = incCancelled
        End Get
    End Property

    Private mLayerDict As Dictionary(Of String, clsFIMTLayerInfo)
    ''' <summary>
    ''' Setting the dictionary fills lstLayerNames. Entries with SymbolDialogOrder below 1 are left
    ''' out, and the rest are ordered by SymbolDialogOrder. Each entry's current layer is listed in
    ''' one pass and its historical layer in a second pass, with every item checked. The whole
    ''' dictionary is still kept in mLayerDict, so LoadSymbols reaches the unlisted entries too. An
    ''' exception on any entry is logged, and no items after it are added.
    ''' </summary>
    Friend WriteOnly Property LayerDict() As Dictionary(Of String, clsFIMTLayerInfo)

        Set(value As Dictionary(Of String, clsFIMTLayerInfo))
            Try
                mLayerDict = value
                Dim mLayerName As String
                Dim pFLayer As IFeatureLayer = Nothing
                Dim pFClass As IFeatureClass
                Dim LayerInfo As clsFIMTLayerInfo

                '    turn the dictionary into a sorted list of layers
                Dim smpleLayers = (From item In mLayerDict
                             Where item.Value.SymbolDialogOrder >= 1).ToList()
                ' List.Sort is not stable, so entries sharing one SymbolDialogOrder value may
                ' appear in either order.
                smpleLayers.Sort(Function(item1, item2) item1.Value.SymbolDialogOrder.CompareTo(item2.Value.SymbolDialogOrder))

                ' Only the keys are kept; each pass below looks the entry up again by key.
                Dim sortedKeys = (From item In smpleLayers
                            Select item.Key).ToList

                Dim pEnum As System.Collections.IEnumerator
                pEnum = sortedKeys.GetEnumerator

                'set layerlist boxes
                lstLayerNames.Items.Clear()

                '    Add current layers
                While pEnum.MoveNext
                    mLayerName = pEnum.Current
                    LayerInfo = mLayerDict(mLayerName)
                    ' Entries whose current layer is Nothing add no item in this pass.
                    pFLayer = LayerInfo.CurrentLayer
                    If Not pFLayer Is Nothing Then
                        pFClass = pFLayer.FeatureClass
                        ' Only simple feature classes are listed, which leaves out annotation,
                        ' dimension and other non-simple classes; LoadLayerSymbols skips the same
                        ' kinds of class.
                        If pFClass.FeatureType = esriFeatureType.esriFTSimple Then
                            If Not pFLayer Is Nothing Then
                                Dim ListBoxIndex As Integer
                                ' GetCheckedLayers later finds the entry whose layer has this name.
                                ListBoxIndex = lstLayerNames.Items.Add(pFLayer.Name)
                                lstLayerNames.SetItemChecked(ListBoxIndex, True)
                            End If
                        End If
                    End If
                End While

                '    Add historical layers                    
                pEnum.Reset()
                ' Second pass over the same sorted keys, so all historical layers follow all
                ' current layers in the list, each group in SymbolDialogOrder.
                While pEnum.MoveNext
                    mLayerName = pEnum.Current
                    LayerInfo = mLayerDict(mLayerName)
                    pFLayer = LayerInfo.CurrentHistLayer
                    If Not pFLayer Is Nothing Then
                        pFClass = pFLayer.FeatureClass
                        If pFClass.FeatureType = esriFeatureType.esriFTSimple Then
                            If Not pFLayer Is Nothing Then
                                Dim ListBoxIndex As Integer
                                ListBoxIndex = lstLayerNames.Items.Add(pFLayer.Name)
                                lstLayerNames.SetItemChecked(ListBoxIndex, True)
                            End If
                        End If
                    End If
                End While

                lstLayerNames.SelectedIndex = -1 ' This deselects the first item
                EnableButtons()
                pFLayer = Nothing

            Catch ex As Exception
                LogError(ex.ToString)
            End Try
        End Set
    End Property

    Private Sub cmdClearAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClearAll.Click
        Try
            ' Unchecking every item also disables the size and style buttons through
            ' EnableButtons.
            SetAllLayers(False)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdColor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdColor.Click
        Try
            ' Colour set with halos: LoadSymbols(True, False) takes LayerFileName for every entry
            ' in the dictionary, checked or not, and resets the marker and line totals to 1.
            LoadSymbols(True, False)
            RefreshMap(MXApp)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdBW_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBW.Click
        Try
            ' Black-and-white set with halos, read from each entry's BWLayerFileName.
            LoadSymbols(False, False)
            RefreshMap(MXApp)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
    Private Sub cmdNoHaloColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNoHaloColor.Click
        Try
            ' Colour set without halos, read from each entry's NoHaloLayerFileName.
            LoadSymbols(True, True)
            RefreshMap(MXApp)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

    Private Sub cmdNoHaloBw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNoHaloBw.Click
        Try
            ' Black-and-white set without halos, read from each entry's NoHaloBWLayerFileName.
            LoadSymbols(False, True)
            RefreshMap(MXApp)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdDecreaseLabel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDecreaseLabel.Click
        Try
            ' Each click multiplies the label size of the checked layers by 0.9 and records the
            ' factor in LabelMultiplier, so Reset can divide it back out later.
            LabelMultiplier = LabelMultiplier * 0.9
            ChangeTextSizes(0.9)
            RefreshMap(MXApp)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdIncreaseLabel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIncreaseLabel.Click
        Try
            LabelMultiplier = LabelMultiplier * 1.1
            ChangeTextSizes(1.1)
            RefreshMap(MXApp)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdIncreaseMarker_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIncreaseMarker.Click
        Try
            ' Sizes compound per click: a 10-point marker becomes 11 after one Larger click and
            ' 12.1 after two.
            MarkerMultiplier = MarkerMultiplier * 1.1
            ChangeMarkerSizes(1.1)
            RefreshMap(MXApp)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdDecreaseMarker_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDecreaseMarker.Click
        Try
            ' Smaller and Larger are not inverses: 1.1 followed by 0.9 gives 0.99, so a 10-point
            ' marker ends at 9.9, and only Reset returns it to its starting size.
            MarkerMultiplier = MarkerMultiplier * 0.9
            ChangeMarkerSizes(0.9)
            RefreshMap(MXApp)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub CmdIncreaseLine_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdIncreaseLine.Click
        Try
            ' Only the polyline layers among the checked ones change; the widths of their renderer
            ' symbols are multiplied by 1.1.
            LineMultiplier = LineMultiplier * 1.1
            ChangeLineWidths(1.1)
            RefreshMap(MXApp)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdDecreaseLine_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDecreaseLine.Click
        Try
            LineMultiplier = LineMultiplier * 0.9
            ChangeLineWidths(0.9)
            RefreshMap(MXApp)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdNormalText_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNormalText.Click
        Try
            ' Sets the font of each checked layer's first label class to regular; no total is kept
            ' for style, so there is nothing to reset.
            ChangeTextStyles(False)
            RefreshMap(MXApp)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdBoldText_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBoldText.Click
        Try
            ChangeTextStyles(True)
            RefreshMap(MXApp)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
    Private Sub cmdResetMarker_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResetMarker.Click
        Try
            ' The divide must happen before the total goes back to 1. With a total of 1.21 the
            ' factor is 1 / 1.21 ≈ 0.826, which turns a 12.1-point marker back into 10. The Reset
            ' buttons are not disabled when nothing is checked; in that case only the total is
            ' cleared.
            ChangeMarkerSizes(1.0 / MarkerMultiplier)
            MarkerMultiplier = 1.0
            RefreshMap(MXApp)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

    Private Sub cmdResetLine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResetLine.Click
        Try
            ' Same order as the marker reset, applied to checked polyline layers only.
            ChangeLineWidths(1.0 / LineMultiplier)
            LineMultiplier = 1.0
            RefreshMap(MXApp)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdResetLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResetLabel.Click
        Try
            ' Divides the label sizes of the checked layers by the label total, which survives
            ' symbol-set loads, then clears the total.
            ChangeTextSizes(1.0 / LabelMultiplier)
            LabelMultiplier = 1.0
            RefreshMap(MXApp)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub lstLayerNames_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLayerNames.SelectedIndexChanged
        Try
            ' Re-evaluates the checked count whenever the selection in the list moves.
            EnableButtons()
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdRemUnused_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemUnused.Click
        Try
            ' Works on the layers of the focus map, not on the checked list, and does not call
            ' RefreshMap.
            RemoveUnusedSymbols()
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdSelectAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectAll.Click
        Try
            SetAllLayers(True)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Routes each checked layer by its geometry. Point layers have every marker in their renderer
    ''' scaled, polyline layers go to IncrementLineMarkers, and polygon, multipoint and other layers
    ''' are passed over. A Nothing or empty set from GetCheckedLayers does nothing.
    ''' </summary>
    Private Sub ChangeMarkerSizes(ByRef Multiplier As Double)
        Try
            Dim pSet As ISet = GetCheckedLayers()
            Dim pLayer As ILayer = Nothing
            Dim pFLayer As IFeatureLayer = Nothing

            If Not pSet Is Nothing Then
                If pSet.Count > 0 Then
                    pSet.Reset()
                    pLayer = pSet.Next
                    While Not pLayer Is Nothing
                        pFLayer = pLayer
                        If pFLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint Then
                            IncrementPointMarkers(pFLayer, Multiplier)
                        ElseIf pFLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                            IncrementLineMarkers(pFLayer, Multiplier)
                        End If
                        pLayer = pSet.Next
                    End While
                End If
            End If
            pLayer = Nothing
            pFLayer = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Scales line widths only on checked layers whose geometry is polyline, so polygon outlines
    ''' keep their width.
    ''' </summary>
    Private Sub ChangeLineWidths(ByRef Multiplier As Double)
        Try
            Dim pSet As ESRI.ArcGIS.esriSystem.ISet = Nothing
            pSet = GetCheckedLayers()

            Dim pLayer As ILayer = Nothing
            Dim pFLayer As IFeatureLayer = Nothing

            If Not pSet Is Nothing Then
                If pSet.Count > 0 Then
                    pSet.Reset()
                    pLayer = pSet.Next
                    While Not pLayer Is Nothing
                        pFLayer = pLayer
                        If pFLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                            IncrementLineWidths(pFLayer, Multiplier)
                        End If
                        pLayer = pSet.Next
                    End While
                End If
            End If
            pLayer = Nothing
            pSet = Nothing
            pFLayer = Nothing
            Exit Sub

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Label sizes change on every checked layer, whatever its geometry, through the first label
    ''' class of each.
    ''' </summary>
    Private Sub ChangeTextSizes(ByRef Multiplier As Double)
        Try
            Dim pSet As ESRI.ArcGIS.esriSystem.ISet = Nothing
            pSet = GetCheckedLayers()
            Dim pLayer As ILayer = Nothing
            Dim pFLayer As IFeatureLayer = Nothing

            If Not pSet Is Nothing Then
                If pSet.Count > 0 Then
                    pSet.Reset()
                    pLayer = pSet.Next
                    While Not pLayer Is Nothing
                        pFLayer = pLayer
                        IncrementLabelSize(pFLayer, Multiplier)
                        pLayer = pSet.Next
                    End While
                End If
            End If
            pSet = Nothing
            pLayer = Nothing
            pFLayer = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Turns bold on or off for the first label class of every checked layer.
    ''' </summary>
    Private Sub ChangeTextStyles(ByRef MakeBold As Boolean)
        Try
            Dim pSet As ESRI.ArcGIS.esriSystem.ISet = Nothing
            pSet = GetCheckedLayers()
            Dim pLayer As ILayer = Nothing
            Dim pFLayer As IFeatureLayer = Nothing

            If Not pSet Is Nothing Then
                If pSet.Count > 0 Then
                    pSet.Reset()
                    pLayer = pSet.Next
                    While Not (pLayer Is Nothing)
                        pFLayer = pLayer
                        SetBoldText(pFLayer, MakeBold)
                        pLayer = pSet.Next
                    End While
                End If
            End If
            pSet = Nothing
            pLayer = Nothing
            pFLayer = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an ArcObjects set of the feature layers behind the checked list items by mapping each
    ''' item's text back to a dictionary entry. An item whose text contains Hist_ yields that
    ''' entry's historical layer, and any other item yields its current layer. Unchecked items and
    ''' items that match no entry are skipped. If anything throws, the function logs and returns
    ''' Nothing, which the Change routines treat as no layers.
    ''' </summary>
    Private Function GetCheckedLayers() As ESRI.ArcGIS.esriSystem.ISet
        Try
            Dim pSet As ESRI.ArcGIS.esriSystem.ISet = Nothing
            pSet = New ESRI.ArcGIS.esriSystem.[Set]
            Dim LyrIndex As Short
            Dim ListBoxIndex As Integer
            Dim layerName As Object
            Dim LayerInfo As clsFIMTLayerInfo
            Dim HistLayerKey As String
            ' Each item is resolved on its own, so when an entry's current layer is checked and
            ' its historical layer is not, only the current layer is added.
            For LyrIndex = 0 To lstLayerNames.Items.Count - 1
                LayerInfo = Nothing
                layerName = lstLayerNames.Items(LyrIndex)
                If lstLayerNames.GetItemChecked(LyrIndex) Then
                    ' Items are layer names (class aliases) and the dictionary is keyed by LayerKey,
                    ' so the item is turned into the key of the entry that holds a layer of its name.
                    layerName = (From item In mLayerDict Where (item.Value.CurrentLayer IsNot Nothing AndAlso item.Value.CurrentLayer.Name = layerName) OrElse (item.Value.CurrentHistLayer IsNot Nothing AndAlso item.Value.CurrentHistLayer.Name = layerName) Select item.Key).FirstOrDefault()
                    ' FirstOrDefault yields Nothing when no entry holds a layer of that name, and
                    ' the first matching entry in dictionary order when several do.
                    If layerName IsNot Nothing AndAlso mLayerDict.ContainsKey(layerName) Then
                        ListBoxIndex = LyrIndex
                        ' The test is on the item text, not on the key: InStr with
                        ' CompareMethod.Text returns 0 only when Hist_ is absent in every casing.
                        If InStr(lstLayerNames.Items(LyrIndex).ToString, "Hist_", CompareMethod.Text) < 1 Then
                            LayerInfo = mLayerDict(layerName)
                            If LayerInfo IsNot Nothing Then
                                If LayerInfo.CurrentLayer IsNot Nothing Then
                                    If TypeOf LayerInfo.CurrentLayer Is IFeatureLayer Then
                                        pSet.Add(LayerInfo.CurrentLayer)
                                    End If
                                End If
                            End If
                        Else
                            '    must be a historical layer
                            HistLayerKey = layerName.ToString.Replace("Hist_", "")
                            ' The key found above loses its Hist_ through String.Replace, which is
                            ' case-sensitive, so other casings stay. Because = ignores case here,
                            ' any casing of Fireline becomes the FireLine key; a key
                            ' Hist_Fireline, for example, ends up looking up FireLine.
                            If HistLayerKey = "Fireline" Then
                                HistLayerKey = "FireLine"
                            End If
                            ' A stripped key that is not in the dictionary throws here, and the
                            ' Catch then makes the whole call return Nothing, so no layer is
                            ' changed by that click.
                            LayerInfo = mLayerDict(HistLayerKey)
                            If LayerInfo IsNot Nothing Then
                                If LayerInfo.CurrentHistLayer IsNot Nothing Then
                                    If TypeOf LayerInfo.CurrentHistLayer Is IFeatureLayer Then
                                        pSet.Add(LayerInfo.CurrentHistLayer)
                                    End If
                                End If
                            End If

                        End If
                    End If
                End If
            Next
            Return pSet
        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Checks or unchecks every item, clears the selection and updates the button states; the text
    ''' and order of the items stay the same.
    ''' </summary>
    Private Sub SetAllLayers(ByRef Checked As Boolean)
        Try
            Dim LyrIndex As Short
            For LyrIndex = 0 To lstLayerNames.Items.Count - 1
                lstLayerNames.SetItemChecked(LyrIndex, Checked)
            Next
            lstLayerNames.SelectedIndex = -1 ' This deselects the first item
            EnableButtons()
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Scales the text symbol of the layer's first annotation class only, and any further label
    ''' classes keep their size. The first class must be label-engine properties; otherwise the cast
    ''' below throws and the layer is only logged.
    ''' </summary>
    Private Sub IncrementLabelSize(ByRef FLayer As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef Multiplier As Double)
        Try
            Dim pGeoFLayer As ESRI.ArcGIS.Carto.IGeoFeatureLayer
            Dim pALProps As ESRI.ArcGIS.Carto.IAnnotateLayerProperties = Nothing
            Dim pAnnoColl As ESRI.ArcGIS.Carto.IAnnotateLayerPropertiesCollection
            Dim pLblEngLayerProps As ESRI.ArcGIS.Carto.ILabelEngineLayerProperties
            Dim v1, v2 As ESRI.ArcGIS.Carto.IElementCollection
            v1 = Nothing
            v2 = Nothing
            Dim pTxtSym As ESRI.ArcGIS.Display.ITextSymbol

            pGeoFLayer = Nothing
            pGeoFLayer = FLayer
            pAnnoColl = pGeoFLayer.AnnotationProperties

            pAnnoColl.QueryItem(0, pALProps, v1, v2) ' Defaults to first in collection.

            pLblEngLayerProps = pALProps
            pTxtSym = pLblEngLayerProps.Symbol
            ScaleTextSymbol(pTxtSym, Multiplier)
            pGeoFLayer = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Scales every symbol the point layer's renderer holds: the single symbol of a simple
    ''' renderer, the symbol of each listed value of a unique value renderer, or each break symbol
    ''' of a class breaks renderer. Other renderer types are left as they are, and a unique value
    ''' renderer's default symbol is not scaled.
    ''' </summary>
    Private Sub IncrementPointMarkers(ByRef FLayer As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef Multiplier As Double)
        'Scale marker from symbol manager - NOTE:  Layer MUST be in checked layer set, and Layer file MUST have been loaded (the routine only cares about what's in the renderer!)
        Try
            Dim eCount As Short
            Dim pGeoFLayer As IGeoFeatureLayer
            Dim QBSym As IMarkerSymbol
            Dim pSymRend As ISimpleRenderer
            Dim pUVRend As IUniqueValueRenderer
            Dim pCBRend As IClassBreaksRenderer
            Dim cVal As String
            pGeoFLayer = Nothing
            pGeoFLayer = FLayer

            If TypeOf pGeoFLayer.Renderer Is ISimpleRenderer Then
                pSymRend = pGeoFLayer.Renderer
                QBSym = pSymRend.Symbol
                ScaleAnyMarker(QBSym, Multiplier)
            ElseIf TypeOf pGeoFLayer.Renderer Is IUniqueValueRenderer Then
                pUVRend = pGeoFLayer.Renderer
                ' A symbol that is not a marker makes the assignment below throw; the outer Catch
                ' logs it, and the remaining values of this layer are not scaled.
                For eCount = 0 To pUVRend.ValueCount - 1
                    cVal = pUVRend.Value(eCount)
                    QBSym = pUVRend.Symbol(cVal)
                    ScaleAnyMarker(QBSym, Multiplier)
                Next eCount
            ElseIf TypeOf pGeoFLayer.Renderer Is IClassBreaksRenderer Then
                pCBRend = pGeoFLayer.Renderer
                For eCount = 0 To pCBRend.BreakCount - 1
                    QBSym = pCBRend.Symbol(eCount)
                    ScaleAnyMarker(QBSym, Multiplier)
                Next

            End If
            pGeoFLayer = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Multiplies the text symbol's size by Multiplier; the symbol is changed in place.
    ''' </summary>
    Private Sub ScaleTextSymbol(ByRef pTxtSym As ESRI.ArcGIS.Display.ITextSymbol, ByRef Multiplier As Double)
        Try
            pTxtSym.Size = pTxtSym.Size * Multiplier
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Multiplies the marker symbol's size by Multiplier; the symbol is changed in place.
    ''' </summary>
    Private Sub ScaleAnyMarker(ByRef QBSym As ESRI.ArcGIS.Display.IMarkerSymbol, ByRef Multiplier As Double)
        Try
            ' A Nothing symbol throws here and is logged inside this routine, so the caller's loop
            ' goes on to the next symbol.
            QBSym.Size = QBSym.Size * Multiplier
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Multiplies the line symbol's width by Multiplier; the symbol is changed in place.
    ''' </summary>
    Private Sub ScaleAnyLine(ByRef LS As ESRI.ArcGIS.Display.ILineSymbol, ByRef Multiplier As Double)
        Try
            LS.Width = LS.Width * Multiplier
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub IncrementLineMarkers(ByRef FLayer As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef Multiplier As Double)
        Try
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same walk over simple, unique value and class breaks renderers as
    ''' IncrementPointMarkers, but multiplies line widths. The unique value default symbol is not
    ''' changed, and a symbol that is not a line symbol throws on assignment into the outer Catch.
    ''' </summary>
    Private Sub IncrementLineWidths(ByRef FLayer As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef Multiplier As Double)
        Try
            'Scale symbol from symbol manager - NOTE:  Layer MUST be in checked layer set, and Layer file MUST have been loaded 
            'Unfortunately, we have to do this with each Symbol in there

            Dim eCount As Short
            Dim pGeoFLayer As IGeoFeatureLayer
            Dim LS As ILineSymbol
            Dim pSimpRend As ISimpleRenderer
            Dim pUVRend As IUniqueValueRenderer
            Dim pCBRend As IClassBreaksRenderer
            Dim cVal As String
            pGeoFLayer = Nothing
            pGeoFLayer = FLayer

            If TypeOf pGeoFLayer.Renderer Is ISimpleRenderer Then
                pSimpRend = pGeoFLayer.Renderer
                LS = pSimpRend.Symbol
                ScaleAnyLine(LS, Multiplier)
            ElseIf TypeOf pGeoFLayer.Renderer Is IUniqueValueRenderer Then
                pUVRend = pGeoFLayer.Renderer
                For eCount = 0 To pUVRend.ValueCount - 1
                    cVal = pUVRend.Value(eCount)
                    LS = pUVRend.Symbol(cVal)
                    ScaleAnyLine(LS, Multiplier)
                Next eCount
            ElseIf TypeOf pGeoFLayer.Renderer Is IClassBreaksRenderer Then
                pCBRend = pGeoFLayer.Renderer
                For eCount = 0 To pCBRend.BreakCount - 1
                    LS = pCBRend.Symbol(eCount)
                    ScaleAnyLine(LS, Multiplier)
                Next

            End If
            pGeoFLayer = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Sets or clears bold on the font of the first annotation class's text symbol, then assigns
    ''' the font back to the symbol; size and the other font settings are kept.
    ''' </summary>
    Private Sub SetBoldText(ByRef FLayer As ESRI.ArcGIS.Carto.IFeatureLayer, ByRef SetToBold As Boolean)
        Try
            'Change the font style of all the text in the FLayer
            Dim pGeoFLayer As ESRI.ArcGIS.Carto.IGeoFeatureLayer
            Dim pALProps As ESRI.ArcGIS.Carto.IAnnotateLayerProperties = Nothing
            Dim pFont As stdole.IFontDisp
            Dim pAnnoColl As ESRI.ArcGIS.Carto.IAnnotateLayerPropertiesCollection
            Dim pLblEngLayerProps As ESRI.ArcGIS.Carto.ILabelEngineLayerProperties
            Dim v1, v2 As ESRI.ArcGIS.Carto.IElementCollection
            v1 = Nothing
            v2 = Nothing
            Dim pTxtSym As ESRI.ArcGIS.Display.ITextSymbol

            pGeoFLayer = Nothing
            pGeoFLayer = FLayer
            pAnnoColl = pGeoFLayer.AnnotationProperties
            pAnnoColl.QueryItem(0, pALProps, v1, v2) ' Defaults to first in collection.

            pLblEngLayerProps = pALProps
            pTxtSym = pLblEngLayerProps.Symbol
            pFont = pTxtSym.Font
            pFont.Bold = SetToBold
            pTxtSym.Font = pFont

            pGeoFLayer = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reapplies a whole symbol set to every dictionary entry, including those left out of the
    ''' list. The current and the historical layer of each entry get the renderer from the layer
    ''' file that GetLayerFile picks for the two flags. Afterwards the marker and line totals go
    ''' back to 1, since the new renderers bring their own sizes and widths.
    ''' </summary>
    Private Sub LoadSymbols(ByRef UseColor As Boolean, ByVal UseNoHaloVersion As Boolean)
        Try
            Dim pEnum As System.Collections.IEnumerator
            Dim layerName As Object
            pEnum = mLayerDict.Keys.GetEnumerator
            While pEnum.MoveNext
                layerName = pEnum.Current
                Dim layerInfo = mLayerDict(layerName)
                LoadLayerSymbols(layerInfo, layerInfo.CurrentLayer, UseColor, UseNoHaloVersion)
                LoadLayerSymbols(layerInfo, layerInfo.CurrentHistLayer, UseColor, UseNoHaloVersion)
            End While
            ' This line is reached even when some layer files were missing and those layers kept
            ' their old renderers; an exception earlier in the loop skips it and leaves the totals
            ' as they were.
            MarkerMultiplier = 1.0 : LineMultiplier = 1.0
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Skips a Nothing layer and non-simple classes, then builds the file path from ResourceFolder,
    ''' the Layers folder and the entry's file name for the chosen style.
    ''' </summary>
    Private Sub LoadLayerSymbols(ByVal pLayerInfo As clsFIMTLayerInfo, ByVal pFeatureLayer As IFeatureLayer, ByVal UseColor As Boolean, ByVal UseNoHaloVersion As Boolean)
        If pFeatureLayer Is Nothing Then Exit Sub
        Dim layerFileName As String
        Dim layerFile As String
        Dim pFClass As IFeatureClass = pFeatureLayer.FeatureClass

        ' only simple feature classes
        If pFClass.FeatureType <> esriFeatureType.esriFTSimple Then
            Exit Sub
        End If

        layerFileName = GetLayerFile(pLayerInfo, UseColor, UseNoHaloVersion)
        layerFile = ResourceFolder & "Layers\" & layerFileName

        LoadLayerSymbols(pFeatureLayer, layerFile)
    End Sub

    ''' <summary>
    ''' Picks one of four file names from the two flags: colour with halo gives LayerFileName,
    ''' colour without halo gives NoHaloLayerFileName, black and white with halo gives
    ''' BWLayerFileName, and black and white without halo gives NoHaloBWLayerFileName.
    ''' </summary>
    Private Function GetLayerFile(ByVal li As clsFIMTLayerInfo, ByVal usecolor As Boolean, ByVal usenohalo As Boolean) As String
        If usecolor Then
            If usenohalo Then
                Return li.NoHaloLayerFileName
            Else
                Return li.LayerFileName
            End If
        Else
            If usenohalo Then
                Return li.NoHaloBWLayerFileName
            Else
                Return li.BWLayerFileName
            End If
        End If
    End Function
    ''' <summary>
    ''' Puts the renderer of the layer stored in a layer file onto FeatLayer; its data source and
    ''' labels are not changed. A missing file, an unreadable stored layer or a template that is not
    ''' valid shows a message box and leaves FeatLayer's renderer as it was. Since LoadSymbols calls
    ''' this for each layer, one bad set can bring one box per layer.
    ''' </summary>
    Private Sub LoadLayerSymbols(ByRef FeatLayer As IFeatureLayer, ByRef LayerFile As String)
        Try
            Dim lFileInfo As System.IO.FileInfo
            Dim pTemplateFeatureLayer As IGeoFeatureLayer = Nothing
            Dim pGxFile As IGxFile
            Dim pLayLayer As IGxLayer = Nothing
            lFileInfo = New System.IO.FileInfo(LayerFile)
            Dim pTemplateGeoLayer As IGeoFeatureLayer = Nothing

            If Not lFileInfo.Exists Then
                MsgBox("The layer file " & LayerFile & Chr(13) & Chr(10) & "was not found. ", MsgBoxStyle.Critical, "Missing Layer File")
                Exit Sub
            Else
                ' GxLayer opens the layer file given as its Path, and Layer then holds the stored
                ' layer; if that is not a geo feature layer, the assignment to IGeoFeatureLayer
                ' throws into the Catch.
                pLayLayer = New GxLayer
                pGxFile = pLayLayer
                pGxFile.Path = LayerFile
                pTemplateGeoLayer = pLayLayer.Layer
                If pTemplateGeoLayer Is Nothing Then
                    MsgBox("Unable to read symbology from layer file " & Chr(13) + Chr(10) & LayerFile & ".", MsgBoxStyle.Critical, "Invalid Layer File")
                    Exit Sub
                Else
                    'Give the Template featurelayer a feature class so that it's valid
                    'Works only because the fields in the ShapeFiles are all common
                    pTemplateGeoLayer.FeatureClass = FeatLayer.FeatureClass
                    ' A template that still reports not valid once FeatLayer's class is attached
                    ' is refused, and FeatLayer keeps its renderer.
                    If pTemplateGeoLayer.Valid Then
                        pTemplateFeatureLayer = FeatLayer
                        ' From here FeatLayer draws with the file's symbols, which is why
                        ' LoadSymbols clears the marker and line totals.
                        pTemplateFeatureLayer.Renderer = pTemplateGeoLayer.Renderer
                    Else
                        MsgBox("Unable to read symbology from layer file " & Chr(13) + Chr(10) & LayerFile & ".", MsgBoxStyle.Critical, "Invalid Layer File")
                        Exit Sub
                    End If
                End If
            End If
            pTemplateFeatureLayer = Nothing
            pLayLayer = Nothing
            pTemplateGeoLayer = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub EnableButtons()
        'Enables or disables depending on whether or not there are any Checked Layers 
        Try
            ' Only the eight size and style buttons follow the checked count; the reset,
            ' symbol-set, select, clear and remove buttons are not touched here.
            Dim bEnable As Boolean = lstLayerNames.CheckedIndices.Count > 0
            cmdIncreaseMarker.Enabled = bEnable
            cmdDecreaseMarker.Enabled = bEnable
            CmdIncreaseLine.Enabled = bEnable
            cmdDecreaseLine.Enabled = bEnable
            cmdIncreaseLabel.Enabled = bEnable
            cmdDecreaseLabel.Enabled = bEnable
            cmdBoldText.Enabled = bEnable
            cmdNormalText.Enabled = bEnable
            Exit Sub

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Redraws the active view, refreshes the table of contents and marks the document changed.
    ''' Every size, style and symbol-set handler calls it after making its change, and any failure
    ''' is only logged.
    ''' </summary>
    Private Sub RefreshMap(ByRef MXApp As ESRI.ArcGIS.Framework.IApplication)
        Try
            Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
            pMxDoc = MXApp.Document
            pMxDoc.ActiveView.Refresh()
            pMxDoc.UpdateContents()
            SetDocDirty()
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Adds Increment to the interval of a line symbol's template pattern, for line symbols that
    ''' expose ILineProperties. A change that would leave the interval at 0 or below is not made, so
    ''' an interval of 2 with an increment of -3 stays 2.
    ''' </summary>
    Private Sub IncrementInterval(ByRef LS As ILineSymbol, ByRef Increment As Short)
        Try
            If TypeOf LS Is ILineProperties Then
                Dim pLineProps As ILineProperties = LS
                Dim pLineTemplate As ITemplate = pLineProps.Template
                If pLineTemplate.Interval + Increment > 0 Then pLineTemplate.Interval = pLineTemplate.Interval + Increment
            End If

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Goes through IDocumentDirty on MXApp's document, so ArcMap treats the new symbology as an
    ''' unsaved change; an unset MXApp is logged, not raised.
    ''' </summary>
    Private Sub SetDocDirty()
        Try
            Dim pApp As ESRI.ArcGIS.Framework.IApplication = MXApp
            Dim Doc As ESRI.ArcGIS.Framework.IDocumentDirty = pApp.Document
            Doc.SetDirty()
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' For each simple geodatabase feature layer in the focus map, group layers included, removes
    ''' from its unique value renderer every value that a query on the renderer's first field cannot
    ''' find. Values are collected first and removed after the loop over ValueCount, so the removals
    ''' do not shift the indexes still being read. The count shown at the end is the total for all
    ''' layers, and loading a symbol set replaces the renderers and so brings the removed values
    ''' back.
    ''' </summary>
    Private Sub RemoveUnusedSymbols()
        Try

            Dim pUID As New UID
            Dim pFeatLayer As IFeatureLayer = Nothing
            Dim pLayer As ILayer = Nothing
            Dim pCursor As ICursor
            pCursor = Nothing
            Dim pFClass As IFeatureClass
            Dim pGeoFLayer As ESRI.ArcGIS.Carto.IGeoFeatureLayer
            Dim pUVRend As ESRI.ArcGIS.Carto.IUniqueValueRenderer
            Dim pField As ESRI.ArcGIS.Geodatabase.IField
            Dim cs As Short
            Dim VList As String
            Dim fld As String
            Dim uVal As String
            Dim pQFilt As ESRI.ArcGIS.Geodatabase.IQueryFilter
            Dim pRow As IRow
            Dim pEnumLyr As IEnumLayer
            Dim pMap As IMap
            Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
            Dim pMxApp As IApplication
            Dim pAVw As IActiveView
            Dim vSplit As Object
            Dim cnt As Integer

            pMxApp = MXApp
            pMxDoc = pMxApp.Document
            pAVw = pMxDoc.ActivatedView
            pMap = pAVw.FocusMap

            ' The UID limits the layer enumeration to IFeatureLayer implementations, and True on
            ' the next call makes it descend into group layers.
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}" 'IFeatureLayer
            cnt = 0
            If pMap.LayerCount > 0 Then
                pEnumLyr = pMap.Layers(pUID, True)
                pEnumLyr.Reset()
                pLayer = pEnumLyr.Next
                While Not pLayer Is Nothing
                    If TypeOf pLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                        pFeatLayer = pLayer
                        ' InStr with CompareMethod.Text returns a position above 0 when the data
                        ' source type contains Geodatabase in any casing; layers from other
                        ' sources are skipped.
                        If InStr(pFeatLayer.DataSourceType, "Geodatabase", CompareMethod.Text) > 0 Then
                            pGeoFLayer = pFeatLayer
                            pFClass = pFeatLayer.FeatureClass
                            If pFClass.FeatureType = esriFeatureType.esriFTSimple Then
                                '    Remove unused from unique classes
                                If TypeOf pGeoFLayer.Renderer Is IUniqueValueRenderer Then
                                    pUVRend = pGeoFLayer.Renderer
                                    ' Only the renderer's first field is tested, so a renderer
                                    ' built on several fields is checked against that one field
                                    ' alone.
                                    pField = pFClass.Fields.Field(pFClass.FindField(pUVRend.Field(0)))
                                    VList = ""
                                    For cs = 0 To pUVRend.ValueCount - 1
                                        uVal = pUVRend.Value(cs)
                                        ' String values are quoted with apostrophes doubled, so a
                                        ' field NAME and a value O'Neil give NAME = 'O''Neil';
                                        ' other field types go in unquoted, for example TYPE = 3.
                                        If pField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString Then
                                            fld = pField.Name & " = '" & uVal.Replace("'", "''") & "'"
                                        Else
                                            fld = pField.Name & " = " & uVal
                                        End If
                                        pQFilt = New ESRI.ArcGIS.Geodatabase.QueryFilter
                                        pQFilt.WhereClause = fld
                                        pQFilt.SubFields = pField.Name
                                        Using rc As New ESRI.ArcGIS.ADF.ComReleaser
                                            ' A recycling cursor is enough, since only whether a
                                            ' first row exists matters; the ComReleaser frees the
                                            ' cursor and any row when the Using block ends, once
                                            ' for each value.
                                            pCursor = pFClass.Search(pQFilt, True)
                                            If Not pCursor Is Nothing Then
                                                rc.ManageLifetime(pCursor)
                                                pRow = pCursor.NextRow
                                                ' No row means no feature carries the value, so the
                                                ' value is queued for removal and counted.
                                                If pRow Is Nothing Then
                                                    VList = VList & uVal & ","
                                                    cnt = cnt + 1
                                                Else
                                                    rc.ManageLifetime(pRow)
                                                End If
                                            Else
                                                ' A search that returns no cursor is also treated as
                                                ' no match.
                                                VList = VList & uVal & ","
                                                cnt = cnt + 1
                                            End If
                                        End Using
                                    Next cs

                                    ' cnt runs over all layers and is not cleared per layer, so it
                                    ' can be above 0 for a layer whose own list is empty; the
                                    ' length test next guards that case.
                                    If cnt > 0 Then
                                        vSplit = Nothing
                                        ' The trailing comma is cut before splitting, so a list
                                        ' A,B, becomes A,B and then the two values A and B.
                                        If VList.Length > 1 Then vSplit = Split(VList.Substring(0, Len(VList) - 1), ",")
                                        If Not vSplit Is Nothing Then
                                            For cs = LBound(vSplit) To UBound(vSplit)
                                                pUVRend.RemoveValue(CStr(vSplit(cs)))
                                            Next cs
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    End If
                    pLayer = pEnumLyr.Next
                End While
            End If

            ' One message reports the total for the whole map; when nothing was removed, the
            ' contents are not refreshed.
            If cnt = 0 Then
                MsgBox("No symbols removed from the legend.", MsgBoxStyle.Information, "Incident Symbols")
            Else
                ' Only the table of contents is refreshed to show the shorter legend; the document
                ' is not marked changed here.
                pMxDoc.UpdateContents()
                MsgBox(cnt & " symbols removed from the legend." & vbCrLf & "To add all symbols back into the legend, press" & vbCrLf & "one of the Standard Symbol buttons on the" & vbCrLf & "Symbols and Labels form.", MsgBoxStyle.Information, "Incident Symbols")
            End If

            pLayer = Nothing
            pFeatLayer = Nothing
            pCursor = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
End Class
