Option Compare Text

''' <summary>
''' Adds one rotated text label to the annotation layer found by sLayKey, inside an editor
''' operation. An editor session must already be running.
''' </summary>
Module modAddAnnotation

    ' <summary> Add annotation features given a given point and text </summary>
    Public Sub AppendAnnoFeatures(ByVal sLayKey As String, ByVal dAngle As Double, ByVal pEditor As ESRI.ArcGIS.Editor.IEditor, ByVal pGeometry As ESRI.ArcGIS.Geometry.IGeometry, ByVal sText As String)

        ' Empty or null text leaves before the editor task, current layer or operation is touched.
        If String.IsNullOrEmpty(sText) = True Then
            Exit Sub
        End If
        Dim pPreviousTask As ESRI.ArcGIS.Editor.IEditTask = Nothing
        Dim wsEdit As ESRI.ArcGIS.Geodatabase.ITransactions = Nothing
        Dim bOperation As Boolean = False
        Try

            Dim pApp As ESRI.ArcGIS.Framework.IApplication
            Dim pActiveView As ESRI.ArcGIS.Carto.IActiveView
            Dim pMainLayer As ESRI.ArcGIS.Carto.IFeatureLayer
            Dim pFeatureLayerInfo As clsFIMTLayerInfo
            Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument

            Dim i As Short
            Dim SubtypeCode As Integer '--- the subtype of the layer

            ' The editor's parent is treated as the ArcMap application, because its document is
            ' read as an IMxDocument.
            pApp = pEditor.Parent
            pMxDoc = pApp.Document
            pActiveView = pMxDoc.ActiveView

            pMainLayer = Nothing

            ' ----- get the layer representing current base or object layer -----
            pFeatureLayerInfo = GetFIMTLayerInfo(pApp, sLayKey)
            pMainLayer = pFeatureLayerInfo.CurrentLayer

            If Not pMainLayer Is Nothing Then
                ' ----- Must make sure that the layer is editable.
                If LayerIsEditable(pMainLayer) = True Then
                    Dim pGraphicsLayer As ESRI.ArcGIS.Carto.IGraphicsLayer
                    pGraphicsLayer = pMainLayer

                    ' ----- the base layer needs to be active
                    pGraphicsLayer.Activate(pActiveView.ScreenDisplay)

                    ' ----- store the current task
                    pPreviousTask = pEditor.CurrentTask

                    ' ----- must set the create new feature task so new feature can be made -----
                    Dim pEditTaskTemp As ESRI.ArcGIS.Editor.IEditTask
                    ' If no task is named "Create New Feature", the current task is left
                    ' unchanged. The task saved above is restored after the operation.
                    For i = 0 To pEditor.TaskCount - 1
                        pEditTaskTemp = pEditor.Task(i)
                        If pEditTaskTemp.Name = "Create New Feature" Then
                            pEditor.CurrentTask = pEditTaskTemp
                            Exit For
                        End If
                    Next

                    ' ----- must set the part of the feature currently being added -----
                    Dim pEditLayers As ESRI.ArcGIS.Editor.IEditLayers
                    pEditLayers = pEditor

                    ' Feature classes without subtypes use code 0. Otherwise the class's default
                    ' subtype is used.
                    If TypeOf pMainLayer.FeatureClass Is ESRI.ArcGIS.Geodatabase.ISubtypes Then
                        Dim pSubtypes As ESRI.ArcGIS.Geodatabase.ISubtypes
                        pSubtypes = pMainLayer.FeatureClass
                        SubtypeCode = pSubtypes.DefaultSubtypeCode
                    Else
                        SubtypeCode = 0
                    End If


                    ' The current layer and subtype are set before the operation starts, so the
                    ' new feature goes to this layer.
                    pEditLayers.SetCurrentLayer(pMainLayer, SubtypeCode)
                    pEditor.StartOperation()
                    bOperation = True
                    Dim pAnnoLayer As ESRI.ArcGIS.Carto.IAnnotationLayer
                    Dim pAnnoClassEx As ESRI.ArcGIS.Carto.IAnnotationClassExtension

                    If pMainLayer.FeatureClass.FeatureType = ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTAnnotation Then
                        pAnnoLayer = pMainLayer
                        pAnnoClassEx = pMainLayer.FeatureClass.Extension 'IAnnotationClassExtension
                    Else
                        MsgBox("This layer is not annotation: " & vbCrLf & pMainLayer.Name & vbCrLf & vbCrLf & "Will not add Annotation.", vbExclamation)
                        pEditor.AbortOperation()
                        bOperation = False
                        pGraphicsLayer.Deactivate()
                        pEditor.CurrentTask = pPreviousTask
                        Exit Sub
                    End If

                    Dim pDataSet As ESRI.ArcGIS.Geodatabase.IDataset

                    pDataSet = pMainLayer.FeatureClass

                    '--- start an edit (don't use start editing, as Editor already knows 
                    '--- we are editing
                    wsEdit = pDataSet.Workspace
                    wsEdit.StartTransaction()

                    Dim pElemCollection As ESRI.ArcGIS.Carto.IElementCollection
                    pElemCollection = New ESRI.ArcGIS.Carto.ElementCollection()

                    pAnnoLayer.BeginAddElements()
                    If sText = "" Then
                        sText = "NULL"
                    End If

                    ' Only point geometry produces an element, and the transaction is committed
                    ' only in this branch.
                    If pGeometry.GeometryType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint Then
                        Dim pPoint As ESRI.ArcGIS.Geometry.IPoint

                        pPoint = pGeometry

                        Dim aElement
                        ' Uses the first symbol of the annotation class, and MakeTextElement
                        ' attaches it at shared symbol index 0.
                        aElement = MakeTextElement(sText, pPoint, dAngle, pAnnoClassEx.Symbol(0))

                        ' ----- put new element in IElementCollection and then add to annotation layer
                        pElemCollection.Add(aElement)
                        pAnnoLayer.DoAddElements(pElemCollection, 0)
                        pElemCollection.Clear()
                        wsEdit.CommitTransaction()
                    Else
                        wsEdit.AbortTransaction()
                    End If

                    ' This call pairs with BeginAddElements and runs whatever the geometry type.
                    pAnnoLayer.EndAddElements()

                    ' ----- turn off generator layer
                    pGraphicsLayer.Deactivate()

                    ' The layer key becomes the operation's name in the undo list.
                    pEditor.StopOperation(sLayKey)
                    bOperation = False
                    pEditor.CurrentTask = pPreviousTask
                Else
                    MsgBox("The Assignment Break Annotation layer is not in the editable workspace.", vbExclamation, "Assignment Break Edit Task")
                End If
            End If

            pMainLayer = Nothing

        Catch ex As Exception
            If Not wsEdit Is Nothing AndAlso wsEdit.InTransaction Then
                wsEdit.AbortTransaction()
            End If
            If bOperation Then
                pEditor.AbortOperation()
            End If
            If Not pPreviousTask Is Nothing Then
                pEditor.CurrentTask = pPreviousTask
            End If
            LogError(ex.ToString)
        End Try


    End Sub

    Private Function MakeTextElement(ByRef sText As String, ByRef pPoint As ESRI.ArcGIS.Geometry.IPoint, ByRef dAngle As Double, ByRef pSymbol As ESRI.ArcGIS.Display.ISymbol) As ESRI.ArcGIS.Carto.ITextElement

        '**********************************************************************
        'Purpose:   Create a text element
        '
        'Inputs:    sText - The text string
        '           pPoint - The point location of element
        '           dAngle - The angle of the text
        '
        'Outputs:   The text element, or Nothing on error
        '**********************************************************************

        Try

            ' ----- create the text element
            Dim pTextElement As ESRI.ArcGIS.Carto.ITextElement
            pTextElement = New ESRI.ArcGIS.Carto.TextElement
            pTextElement.Text = sText

            ' ----- add the symbol of annotation on the layer
            Dim pSymbolCollEl As ESRI.ArcGIS.Carto.ISymbolCollectionElement
            pSymbolCollEl = pTextElement
            pSymbolCollEl.SharedSymbol(0) = pSymbol
            ' ----- add location and text string and other properties
            Dim pElement As ESRI.ArcGIS.Carto.IElement
            pElement = pTextElement
            pElement.Geometry = pPoint

            ' ----- turn the text if a rotation angle was given
            If dAngle <> 0 Then
                Dim pTransform2D As ESRI.ArcGIS.Geometry.ITransform2D
                pTransform2D = pTextElement
                ' Converts degrees to radians, for example 90 to about 1.5708. The rotation is
                ' about the anchor point, so the label stays in place. An angle of 0 skips this
                ' step.
                pTransform2D.Rotate(pPoint, dAngle * (3.141592657 / 180))
            End If


            MakeTextElement = pTextElement
        Catch ex As Exception
            LogError(ex.ToString)
            MakeTextElement = Nothing
        End Try


    End Function
End Module
