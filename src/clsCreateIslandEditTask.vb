' Provides an ArcMap edit task that cuts an island out of a fire perimeter polygon. Activate sets
' up a polygon sketch and, when the FirePerimeter layer can be edited, makes that layer the
' editor's target; otherwise it restores the previous task. OnFinishSketch checks that the drawn
' area lies within exactly one perimeter polygon, removes that area from the polygon, and creates
' a PerimeterSector line along the island's outline. The new line carries the perimeter's
' metadata, unit assignment, OID and label. Both writes happen inside one editor operation, which
' is aborted if an exception occurs after it has started.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports System
Imports ESRI.ArcGIS.Geoprocessor

Public Class clsCreateIslandEditTask
	Implements ESRI.ArcGIS.Editor.IEditTask


	Private Const EDITTASK_NAME = "FIMT(NET): Create Island"
	Private mMXApp As IMxApplication
    Private mEditor As IEditor
	Private m_editSketch As IEditSketch
	Private m_editLayer As IEditLayers
	Private m_mxDoc As IMxDocument

	Public Sub Activate(ByVal Editor As ESRI.ArcGIS.Editor.IEditor, ByVal oldTask As ESRI.ArcGIS.Editor.IEditTask) Implements ESRI.ArcGIS.Editor.IEditTask.Activate
		'Safety check
		If Editor Is Nothing Then Exit Sub 'something went wrong

		'Set the member vars
		mEditor = Editor
		' The sketch is set to polygon at the start, so it is a polygon sketch even when the layer
		' check below hands control back.
		m_editSketch = TryCast(Editor, IEditSketch)
		m_editSketch.GeometryType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
		m_editLayer = TryCast(Editor, IEditLayers)
		m_mxDoc = TryCast(CType(mEditor.Parent, IApplication).Document, IMxDocument)

        Try

            Dim editLayer As IEditLayers
            Dim editFeatureLayer As IFeatureLayer = Nothing
            Dim editSketch As IEditSketch
            Dim fpFC As IFeatureClass
            Dim perimeterLayerInfo As clsFIMTLayerInfo

            mMXApp = mEditor.Parent
            editLayer = Editor
            editSketch = Editor

            perimeterLayerInfo = GetFIMTLayerInfo(mMXApp, "FirePerimeter")
            editFeatureLayer = perimeterLayerInfo.CurrentLayer
            If Not editFeatureLayer Is Nothing Then
                'In this case, we will set the perimeter layer to be the current layer,
                'but we do not care if we can edit it.
                If LayerIsEditable(editFeatureLayer) Then
                    fpFC = editFeatureLayer.FeatureClass
                    editLayer.SetCurrentLayer(editFeatureLayer, 0)
                    ' The perimeter class's shape type then replaces the polygon setting made
                    ' earlier.
                    editSketch.GeometryType = fpFC.ShapeType
                Else
                    ' A perimeter layer that cannot be edited is reported to the user before the
                    ' previous task is restored.
                    MsgBox("The Fire Perimeter layer is not in the editable workspace.", _
                        MsgBoxStyle.Exclamation, EDITTASK_NAME)
                    mEditor.CurrentTask = oldTask
                End If
            Else
                MsgBox("The Fire Perimeter layer was not found in this map.", MsgBoxStyle.Exclamation, EDITTASK_NAME)
                mEditor.CurrentTask = oldTask
            End If
            editFeatureLayer = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
            ' An error during setup also hands control back to the previous task, after it has
            ' been logged.
            Editor.CurrentTask = oldTask
        End Try

	End Sub

	''' <summary>
	''' Releases the editor, sketch, layer and document references; mMXApp stays set until the next
	''' Activate replaces it.
	''' </summary>
	Public Sub Deactivate() Implements ESRI.ArcGIS.Editor.IEditTask.Deactivate
		mEditor = Nothing
		m_editSketch = Nothing
		m_editLayer = Nothing
		m_mxDoc = Nothing
    End Sub

	Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Editor.IEditTask.Name
		Get
            Name = EDITTASK_NAME
		End Get
	End Property

	Public Sub OnDeleteSketch() Implements ESRI.ArcGIS.Editor.IEditTask.OnDeleteSketch

	End Sub

	Public Sub OnFinishSketch() Implements ESRI.ArcGIS.Editor.IEditTask.OnFinishSketch
        ' True only between StartOperation and StopOperation, so the Catch aborts just an
        ' operation that is still open.
        Dim bStartOperationCalled As Boolean
        Try

            Dim i As Integer
            Dim pActiveView As ESRI.ArcGIS.Framework.IApplication
            Dim pEditSketch As IEditSketch
            Dim pFeatCursor As IFeatureCursor
            Dim pFiLayerInfo As clsFIMTLayerInfo
            Dim pGeomSource As IGeometry
            Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
            Dim pNewGeometry As IGeometry
            Dim pPerimeter As IFeatureClass
            Dim pPerimeterLayer As IFeatureLayer
            Dim pPolygon As IGeometry
            Dim pSourceFeat As IFeature
            Dim pTargetFC As IFeatureClass
            Dim pTargetLayer As IFeatureLayer
            Dim pTableCount As ITable
            Dim pSpaFilter As ISpatialFilter
            Dim pTopoOp As ITopologicalOperator
            Dim outWS As IWorkspace

            pPerimeterLayer = Nothing
            pTargetLayer = Nothing
            ' The incident workspace is later given to the unit assignment handler.
            outWS = GetFIMTWorkspace()

            pFiLayerInfo = GetFIMTLayerInfo(mMXApp, "FirePerimeter")
            pPerimeterLayer = pFiLayerInfo.CurrentLayer
            pPerimeter = pPerimeterLayer.FeatureClass
            pFiLayerInfo = GetFIMTLayerInfo(mMXApp, "PerimeterSector")
            pTargetLayer = pFiLayerInfo.CurrentLayer
            pTargetFC = pTargetLayer.FeatureClass
            pEditSketch = mEditor
            pGeomSource = pEditSketch.Geometry

            pTopoOp = CType(pGeomSource, ITopologicalOperator)
            ' Simplifying first gives the within test and the symmetric difference a topologically
            ' valid polygon, even if the drawn outline crosses itself.
            If Not pTopoOp.IsSimple Then pTopoOp.Simplify()

            'Make sure geometry is in the correct spatial reference.	
            ProjectGeomToFC(pGeomSource, pPerimeter)

            'Make sure the geometry intersects exactly one polygon.
            pTableCount = Nothing
            pSpaFilter = New SpatialFilterClass
            With pSpaFilter
                .Geometry = pGeomSource
                .GeometryField = pPerimeter.ShapeFieldName
                ' esriSpatialRelWithin selects perimeter features that contain the query geometry,
                ' so the drawn area must lie entirely inside a polygon to be counted.
                .SpatialRel = esriSpatialRelEnum.esriSpatialRelWithin
            End With
            pTableCount = pPerimeter

            ' The count uses the same filter as the later search: 0 means the area crosses a
            ' boundary or lies outside every perimeter, more than 1 means overlapping perimeters,
            ' and only exactly 1 goes on.
            i = pTableCount.RowCount(pSpaFilter)
            If i = 0 Then
                MsgBox("The island could not be created because the area " & _
                    " you drew is not completely inside a single perimeter " & _
                    "polygon.", MsgBoxStyle.Information, EDITTASK_NAME)
                Exit Sub
            ElseIf i > 1 Then
                MsgBox("The island could not be created because the area " & _
                    "you drew is in the overlap of two or more perimeter " & _
                    "polygons.", MsgBoxStyle.Information, EDITTASK_NAME)
                Exit Sub
            End If

            'Perform some editing operations.
            mEditor.StartOperation()
            bStartOperationCalled = True

            pFeatCursor = Nothing
            Using comReleaser As ESRI.ArcGIS.ADF.ComReleaser = New ESRI.ArcGIS.ADF.ComReleaser
                ' With exactly one match, the first feature from this non-recycling cursor is that
                ' perimeter; the ComReleaser frees the cursor when the Using block ends.
                pFeatCursor = pPerimeter.Search(pSpaFilter, False)
                comReleaser.ManageLifetime(pFeatCursor)
                'Fetch the source perimeter feature to update from
                pSourceFeat = pFeatCursor.NextFeature

                'Update Geometry of perimeter.
                pPolygon = pSourceFeat.ShapeCopy
                pTopoOp = CType(pPolygon, ITopologicalOperator)
                ' Because the sketch lies inside the polygon, the symmetric difference is the
                ' polygon with the sketch cut out as a hole; for example, a 100 by 100 perimeter
                ' and a 10 by 10 island leave an area of 9900.
                pNewGeometry = pTopoOp.SymmetricDifference(pGeomSource)
                Dim perimUpdate As IFirePerimeterUpdate = GetPerimeterUpdate()
                ' The perimeter-update handler is switched off only while the new shape is stored,
                ' and the Finally switches it back on even if Store throws.
                perimUpdate.Enabled = False
                Try
                    pSourceFeat.Shape = pNewGeometry
                    pSourceFeat.Store()
                Finally
                    perimUpdate.Enabled = True
                End Try
                Dim FPMetadata As clsFIMTMetadataNET = New clsFIMTMetadataNET
                FPMetadata.IncidentWorkspace = GetFIMTWorkspace()
                ' Metadata and unit assignment are read from the source perimeter so the new
                ' sector line inherits them.
                FPMetadata.GetFeatureMetaData(pSourceFeat)
                Dim assignmentDH As clsUnitAssignmentDH = New clsUnitAssignmentDH
                assignmentDH.Workspace = outWS
                assignmentDH.GetFeatureAssignment(FPMetadata.IncidentWorkspace, pSourceFeat)

                pTopoOp = pGeomSource
                ' The boundary of the drawn polygon is its outline as a polyline, and it becomes
                ' the new sector's shape.
                Dim pLine As IPolyline = CType(pTopoOp.Boundary, IPolyline)
                pTopoOp = pLine
                pTopoOp.Simplify()
                Dim pTargetFeat As IFeature = pTargetFC.CreateFeature
                pTargetFeat.Shape = pLine
                Dim rowSubT As IRowSubtypes = pTargetFeat
                ' Defaults are set before the assignment, metadata, PerimeterID and Label, so
                ' those values override any field defaults.
                rowSubT.InitDefaultValues()
                'Save assignment info and metadata.
                assignmentDH.SaveFeatureAssignment(pTargetFeat)
                FPMetadata.SaveMetadata(pTargetFeat)
                'Set the PerimeterID
                i = pTargetFC.FindField("PerimeterID")
                If Not i = -1 Then
                    ' The sector records the OID of the perimeter it was cut from; this is skipped
                    ' when the field does not exist.
                    pTargetFeat.Value(i) = pSourceFeat.OID
                End If
                'Set label here.
                Dim strLabel As String
                i = pSourceFeat.Fields.FindField("Label")
                If Not i = -1 Then
                    ' A null label becomes an empty string, and the label is copied only when both
                    ' classes have a Label field.
                    strLabel = IIf(IsDBNull(pSourceFeat.Value(i)), "", pSourceFeat.Value(i))
                    i = pTargetFeat.Fields.FindField("Label")
                    If Not i = -1 Then
                        pTargetFeat.Value(i) = strLabel
                    End If
                End If
                pTargetFeat.Store()

                ' Both Store calls fall inside this one undoable operation named after the task.
                mEditor.StopOperation(EDITTASK_NAME)
                bStartOperationCalled = False

            End Using 'comReleaser
            pActiveView = mMXApp
            pMxDoc = CType(pActiveView.Document, IMxDocument)
            ' The view is refreshed after the operation has closed, so the map shows the hole and
            ' the new line together.
            pMxDoc.ActiveView.Refresh()
            pActiveView = Nothing
            pMxDoc = Nothing

            'Release the layer references once they are no longer needed.
            pPerimeterLayer = Nothing
            pTargetLayer = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
            ' Aborting here rolls back the perimeter change when a later step, such as creating
            ' the sector, fails.
            If Not mEditor Is Nothing AndAlso bStartOperationCalled Then
                mEditor.AbortOperation()
            End If
        End Try

	End Sub

End Class
