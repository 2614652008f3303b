' Provides an editing tool that splits one perimeter assignment line in two. The user clicks a
' start point, stretches a rubberband and clicks an end point, and the segment between the clicks
' becomes a cutter. OnMouseDown and OnMouseMove drive a three-value state held in mState, and
' ResetTool clears the stored points, the feedback and the temporary green and blue graphics
' between attempts. SplitFireLine finds the single line the cutter crosses, previews its two parts
' and asks for an assignment for each part in a dialog. It then writes two new features, copies
' attributes, deletes the original and refreshes dissolves and breakpoints, all inside one edit
' operation.
Option Compare Text

Imports ADF = ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Editor

Public NotInheritable Class toolSplitSectorLine
    Inherits ADF.BaseClasses.BaseTool

    ' State machine values for the cutter
    Private Enum ToolState
        ''' <summary>
        ''' StateInactive is set on creation and deactivation and blocks all mouse and key handling.
        ''' OnClick, Escape and each finished cut return to StateFirstPt, and only the first click
        ''' moves to StateSecondPt.
        ''' </summary>
        StateFirstPt = 1
        StateSecondPt = 2
        StateInactive = 3
    End Enum

    'application object
    Private m_application As IApplication
    'mapping application object
    Private mMXApp As IMxApplication

    Private mEditor As IEditor

    ''' <summary>
    ''' Map-space points captured by the two clicks. ResetTool clears both, and both must be set
    ''' before SplitFireLine builds the cutter from them.
    ''' </summary>
    Private mStartPoint As IPoint
    Private mEndPoint As IPoint

    Private mState As ToolState
    ''' <summary>
    ''' Created lazily on the first mouse move after the first click, so it stays Nothing until the
    ''' pointer moves. It is stopped and released on the second click or on reset.
    ''' </summary>
    Private mFeedback As INewLineFeedback  'rubberband

    ''' <summary>
    ''' Preview graphics for the two cut parts, held so that ClearLines can delete exactly these
    ''' elements from the graphics layer.
    ''' </summary>
    Private mGreenGraphic As ILineElement
    Private mBlueGraphic As ILineElement

    Public Sub New()
        MyBase.m_caption = "Split Assignment Line"  'localizable text
        MyBase.m_message = "Split a single FIMT perimeter assignment line into two."  'localizable text
        MyBase.m_toolTip = "Split Assignment Line"  'localizable text
        MyBase.m_name = "Fimt.Editing.toolSplitSectorLine"
        Try
            Dim bitmapResourceName As String = Me.GetType.Name & ".bmp"
            ' The cursor is loaded from an embedded resource named after the class type. If that
            ' resource is missing, the error is traced and the tool keeps the default cursor.
            MyBase.m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType.Name & ".cur")
        Catch e As System.Exception
            System.Diagnostics.Trace.WriteLine(e.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Exit Sub
        ' The hook is cast directly, so a hook that is not an IApplication throws here. The shared
        ' g_App is filled only if no earlier component has set it.
        m_application = CType(hook, IApplication)

        If g_App Is Nothing Then
            g_App = m_application
        End If

        mMXApp = TryCast(m_application, IMxApplication)

        ' The editor is captured once at creation. Later mouse and split code reads its display,
        ' map and operations without checking it for Nothing.
        mEditor = GetEditor()
        mState = ToolState.StateInactive

        'Disable if it is not ArcMap
        If TypeOf hook Is IMxApplication Then
            MyBase.m_enabled = True
        Else
            MyBase.m_enabled = False
        End If
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' Enabled is recomputed on every query: the base flag must be on, a FIMT workspace
            ' must exist, and an edit session must be in progress. Each check also refreshes its
            ' global flag, and any exception disables the tool.
            Dim result As Boolean = False
            Try
                result = MyBase.Enabled

                'get the correct extension
                If (result) Then
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    result = g_HasFimtWorkSpace
                End If

                If (result) Then
                    'If they aren't editing, they can't edit targets
                    g_IsEditing = EditInProgress(m_application)
                    result = g_IsEditing
                End If

            Catch ex As Exception
                result = False
            End Try
            Return result
        End Get
    End Property

    'Occurs when the tool is deactivated
    Public Overrides Function Deactivate() As Boolean
        ' Clearing before marking the tool inactive removes any half-drawn rubberband or preview
        ' graphics left behind when the user switches tools.
        ResetTool()
        mState = ToolState.StateInactive
        Return MyBase.Deactivate
    End Function

    'Occurs when this tool is clicked
    Public Overrides Sub OnClick()
        ResetTool()
        mState = ToolState.StateFirstPt
    End Sub

    ' Called when the user presses a key.
    '   Our cutter can be aborted by pressing <ESC>
    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer)
        MyBase.OnKeyDown(keyCode, Shift)

        ' Keys are ignored until OnClick activates the tool. Escape discards the first point and
        ' any feedback but leaves the tool ready for a new first click.
        If mState = ToolState.StateInactive Then Exit Sub

        If keyCode = System.Windows.Forms.Keys.Escape Then
            ResetTool()
            mState = ToolState.StateFirstPt

        End If
    End Sub

    ' Gets called on mouse down. If we are currently sketching a cut line, finish it.
    '   This would occur when the mouse was pressed for the second time.
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            If mState = ToolState.StateInactive Then Exit Sub

            Dim mapPoint As IPoint = New PointClass
            ' Screen pixels are converted through the editor display's transformation, so the
            ' stored points are in the display's map units and spatial reference.
            mapPoint = mEditor.Display.DisplayTransformation.ToMapPoint(X, Y)

            If mState = ToolState.StateFirstPt Then
                mStartPoint = mapPoint
                mState = ToolState.StateSecondPt
            Else
                mEndPoint = mapPoint
                ' The rubberband is stopped before splitting so that its drawing does not linger
                ' over the preview graphics and the dialog.
                If mFeedback IsNot Nothing Then mFeedback.Stop()
                mFeedback = Nothing
                SplitFireLine()
                ' Whether the split was saved, cancelled or refused, the state returns to
                ' StateFirstPt so the user can cut again without reselecting the tool.
                ResetTool()
                mState = ToolState.StateFirstPt
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            If mState <> ToolState.StateSecondPt Then Exit Sub

            ' The feedback is started at mStartPoint only once; later moves just stretch it to the
            ' current pointer location.
            If mFeedback Is Nothing Then
                mFeedback = New NewLineFeedbackClass()
                mFeedback.Display = mEditor.Display
                mFeedback.Start(mStartPoint)
            End If

            Dim mapPoint As IPoint = mEditor.Display.DisplayTransformation.ToMapPoint(X, Y)
            mFeedback.MoveTo(mapPoint)
            mapPoint = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    'Occurs when mouse button is released
    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    End Sub

    Private Sub ResetTool()
        Try
            ' A refresh is issued only when a graphic or feedback was present, which avoids
            ' redrawing the whole view when nothing was on screen.
            Dim needsRefresh As Boolean = False

            mStartPoint = Nothing
            mEndPoint = Nothing
            ' ClearLines must run before the graphic fields are set to Nothing, because it deletes
            ' the elements those fields still reference.
            ClearLines()

            If mGreenGraphic IsNot Nothing Then
                needsRefresh = True
                mGreenGraphic = Nothing
            End If

            If mBlueGraphic IsNot Nothing Then
                needsRefresh = True
                mBlueGraphic = Nothing
            End If

            If mFeedback IsNot Nothing Then
                needsRefresh = True
                mFeedback.Stop()
                mFeedback = Nothing
            End If

            If needsRefresh Then
                Dim mxDoc As IMxDocument
                mxDoc = CType(m_application.Document, IMxDocument)
                mxDoc.ActiveView.Refresh()
            End If

        Catch ex As Exception
            LogError(ex.ToString)
            SyncWarning()
        End Try
    End Sub

    Private Sub SplitFireLine()
        ' Records whether StartOperation has run, so that the catch block aborts an edit operation
        ' only when one is open.
        Dim tOperationStarted As Boolean = False
        Dim assignSplit As frmSplitAssignment = Nothing

        Try

            Using Releaser As New ADF.ComReleaser
                Dim fireFeatureLayer As IFeatureLayer = Nothing 'You'll use this feature layer later to find features from this layer that your drawn line crosses.
                ' The target is the current layer for the "PerimeterSector" entry. Without that
                ' layer, the method returns before drawing or writing anything.
                Dim fireLayerInfo As clsFIMTLayerInfo = GetFIMTLayerInfo(mMXApp, "PerimeterSector")
                fireFeatureLayer = fireLayerInfo.CurrentLayer

                If fireFeatureLayer Is Nothing Then
                    Exit Sub
                End If
                Dim fireFeatureClass As IFeatureClass = fireFeatureLayer.FeatureClass
                EnableLargeFeatureEditing(fireFeatureClass)
                Dim drawnLine As IPolyline = Nothing

                ' The cutter is a single two-point segment from the first click to the second,
                ' added to an empty polyline made by the geometry environment.
                Dim line As ILine = New LineClass
                line.PutCoords(mStartPoint, mEndPoint)

                Dim geomEnvironment As IGeometryFactory = New GeometryEnvironment
                geomEnvironment.CreateEmptyGeometryByESRIType(esriShapeType.esriShapePolyline, drawnLine)

                Dim mainSegmentCol As ISegmentCollection = drawnLine
                mainSegmentCol.AddSegment(line)

                ' Tagging the line with the display's spatial reference gives the following
                ' projection a source coordinate system to convert from.
                drawnLine.SpatialReference = mEditor.Display.DisplayTransformation.SpatialReference

                'Project the drawn line to the fire perimeter's spatial reference in case they aren't the same.
                ProjectGeomToFC(drawnLine, fireFeatureClass)

                Dim topoOp As ITopologicalOperator = drawnLine
                ' Simplify prepares the cutter for the spatial query and for the later Intersect
                ' and Cut calls, which work on simple geometry.
                topoOp.Simplify()

                'We'll use this drawn line as a spatial filter to find which fire lines it intersects.
                Dim application As IApplication = mMXApp
                Dim mxDoc As IMxDocument = CType(application.Document, IMxDocument)

                Dim map As IMap = mxDoc.FocusMap
                Dim mapSelEvents As ISelectionEvents = map
                Dim layerSel As IFeatureSelection = fireFeatureLayer 'Ensure your feature layer is in the Map object as well as within FeatureSelection; FeatureLayers inherently implement the FeatureSelection interface
                Dim globalWorkspace As IWorkspace = GetFIMTWorkspace()

                'Clear the selection before creating the new selection set.
                layerSel.Clear()
                ' Clearing both the layer and map selections and raising SelectionChanged on each
                ' keeps the selection display in step before the search.
                layerSel.SelectionChanged()
                map.ClearSelection()

                mapSelEvents.SelectionChanged()

                Dim spaFilt As New SpatialFilter
                Dim fireFeatureCursor As IFeatureCursor = Nothing
                spaFilt.Geometry = drawnLine
                Dim fireFeatureClassNameString As String = fireFeatureClass.ShapeFieldName
                spaFilt.GeometryField = fireFeatureClassNameString
                spaFilt.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
                ' Recycling is off, so each returned feature is a separate object. This matters
                ' because the first feature is kept and edited after the cursor advances.
                fireFeatureCursor = fireFeatureClass.Search(spaFilt, False)
                Releaser.ManageLifetime(fireFeatureCursor)
                Dim feature As IFeature
                feature = fireFeatureCursor.NextFeature()

                ' A cutter that crosses no perimeter line just beeps and returns, leaving nothing
                ' drawn or written.
                If feature Is Nothing Then
                    Beep()
                    Exit Sub
                End If


                'Release objects for garbage collection.
                spaFilt = Nothing

                Dim bIntersect As IPolyline
                Dim feature2 As IFeature
                ' Reading one more row enforces the one-line rule: if the cutter touches a second
                ' feature, the split is refused with a message.
                feature2 = fireFeatureCursor.NextFeature()
                If (Not feature2 Is Nothing) Then
                    MsgBox("Please cut across only one perimeter line at a time.", MsgBoxStyle.Information, "Split Assignment Line")
                    Exit Sub
                Else
                    feature2 = Nothing
                End If

                'Check for crosspoint on only one boundary segment.
                bIntersect = feature.ShapeCopy
                ' The intersection runs on a copy of the feature's shape, so the stored feature
                ' stays untouched until the new features are written. topoOp now points at this
                ' copy for the later Cut.
                topoOp = bIntersect

                Dim xPts As IPointCollection
                xPts = topoOp.Intersect(drawnLine, esriGeometryDimension.esriGeometry0Dimension)
                ' A 0-dimension intersection returns the crossing points. Any count other than 1
                ' is rejected, such as 2 for a cutter that enters and leaves a curving line, so
                ' only a single crossing reaches Cut.
                If xPts.PointCount <> 1 Then
                    MsgBox("Please cross the perimeter at only one location.", MsgBoxStyle.Information, "Split Assignment Line")
                    Exit Sub
                End If

                Dim metadata As New clsFIMTMetadataNET

                ' Metadata is read from the original now and written to both new features after
                ' the field copy, so whatever it writes is applied on top of the copied values.
                metadata.GetFeatureMetaData(feature)

                Dim currentAssignment As New clsUnitAssignmentDH
                currentAssignment.Workspace = globalWorkspace
                currentAssignment.GetFeatureAssignment(globalWorkspace, feature)

                Dim GreenPart As IPolyline = Nothing
                Dim BluePart As IPolyline = Nothing

                topoOp.Simplify()
                ' Cut divides the copied shape at the cutter into left and right polylines. The
                ' first part is previewed in green and the second in blue, matching the dialog's
                ' GreenAssignment and BlueAssignment.
                topoOp.Cut(drawnLine, GreenPart, BluePart)

                mGreenGraphic = DrawLinePart(GreenPart, 0, 255, 0)
                mBlueGraphic = DrawLinePart(BluePart, 0, 0, 255)

                ' Refreshing and pumping messages paints the preview before the modal dialog
                ' opens, so the user can see which part is which colour.
                mxDoc.ActiveView.Refresh()
                System.Windows.Forms.Application.DoEvents()

                ' Each part gets its own assignment object loaded from the original feature. The
                ' dialog therefore starts both sides with the current assignment, and edits to one
                ' side do not change the other.
                Dim defaultBlue As New clsUnitAssignmentDH
                defaultBlue.Workspace = globalWorkspace
                defaultBlue.GetFeatureAssignment(globalWorkspace, feature)

                Dim defaultGreen As New clsUnitAssignmentDH
                defaultGreen.Workspace = globalWorkspace
                defaultGreen.GetFeatureAssignment(globalWorkspace, feature)

                assignSplit = New frmSplitAssignment
                With assignSplit
                    .BlueAssignment = defaultBlue
                    .GreenAssignment = defaultGreen
                    .Cancelled = False
                End With
                System.Windows.Forms.Application.DoEvents()
                ' ShowDialog blocks until the user closes the form. Its Cancelled flag, set to
                ' False beforehand, decides whether anything is written.
                assignSplit.ShowDialog()

                Dim GreenFeature As IFeature
                Dim BlueFeature As IFeature
                Dim rowSubtypes As IRowSubtypes
                Dim field As IField
                Dim dissolve As clsSectorDissolve
                Dim mySync As clsBreakPointSync

                If Not assignSplit.Cancelled Then

                    'Up to this point, we haven't written anzy data.
                    'Now we'll set up our edit session
                    mEditor.StartOperation()
                    ' From here on, every write is inside one edit operation, so the whole split
                    ' undoes as a single step named after the tool, and an exception aborts it.
                    tOperationStarted = True

                    'Create the two results to replace the old one
                    GreenFeature = fireFeatureClass.CreateFeature()
                    GreenFeature.Shape = GreenPart
                    rowSubtypes = GreenFeature
                    ' InitDefaultValues fills subtype and field defaults before attributes are
                    ' copied, so fields that are null on the original keep these defaults.
                    rowSubtypes.InitDefaultValues()

                    BlueFeature = fireFeatureClass.CreateFeature()
                    BlueFeature.Shape = BluePart
                    rowSubtypes = BlueFeature
                    rowSubtypes.InitDefaultValues()

                    'Copy attributes from the original perimeter box
                    Dim iCount As Integer
                    ' Fields are matched by index, which works because both new features come from
                    ' the same class as the original. Geometry, blob, object ID and non-editable
                    ' fields are skipped, so the cut shapes and the new object IDs stay in place.
                    For iCount = 0 To feature.Fields.FieldCount - 1
                        field = feature.Fields.Field(iCount)
                        If Not (field.Type = esriFieldType.esriFieldTypeGeometry) _
          And Not (field.Type = esriFieldType.esriFieldTypeBlob) _
          And Not (field.Type = esriFieldType.esriFieldTypeOID) _
          And field.Editable = True Then

                            ' Null values are not copied, which leaves the defaults from
                            ' InitDefaultValues instead of overwriting them with null.
                            If IsDBNull(feature.Value(iCount)) = False Then
                                BlueFeature.Value(iCount) = feature.Value(iCount)
                                GreenFeature.Value(iCount) = feature.Value(iCount)
                            End If
                        End If
                    Next iCount

                    'Set proper unit assignment on each feature
                    defaultGreen.SaveFeatureAssignment(GreenFeature)
                    ' Assignments are saved after the copy, so whatever each one writes is applied
                    ' on top of the copied attributes.
                    defaultBlue.SaveFeatureAssignment(BlueFeature)

                    'Save metadata
                    metadata.SaveMetadata(GreenFeature)
                    metadata.SaveMetadata(BlueFeature)

                    'update and delete old
                    BlueFeature.Store()
                    GreenFeature.Store()
                    ' The original is deleted only after both replacements are stored. A failure
                    ' before this point aborts the operation and leaves the original intact.
                    feature.Delete()

                    'Updated all the affected breakpoints
                    dissolve = New clsSectorDissolve
                    mySync = New clsBreakPointSync
                    ' Dissolve and breakpoint updates run inside the same operation, after the new
                    ' lines exist, so an undo reverses them together with the split.
                    dissolve.DissolveSectorLines(mMXApp)
                    mySync.UpdateAllBreakpoints(mMXApp)

                    'Reset the flag to assume no problems exist.
                    mEditor.StopOperation("Split Assignment Line")
                    tOperationStarted = False
                End If
                ' The form is closed and disposed on both the saved and the cancelled path. The
                ' Finally block covers the case of an exception.
                assignSplit.Close()
                assignSplit.Dispose()
                assignSplit = Nothing

                System.Windows.Forms.Application.DoEvents()
                ' The preview graphics are removed and their fields cleared here, so the ResetTool
                ' call that follows finds nothing left to delete.
                ClearLines()
                mGreenGraphic = Nothing
                mBlueGraphic = Nothing

                'Clear the selection.
                layerSel.Clear()
                layerSel.SelectionChanged()
                mapSelEvents.SelectionChanged()   'Redraw dimmed items.
                RecalculateSpatialIndices()
                mxDoc.ActiveView.Refresh()
                System.Windows.Forms.Application.DoEvents()

                ' These assignments to Nothing drop references early. The cursor is released
                ' separately by the ComReleaser when the Using block ends.
                fireLayerInfo = Nothing
                layerSel = Nothing
                mapSelEvents = Nothing
                dissolve = Nothing
                mySync = Nothing
                defaultGreen = Nothing
                defaultBlue = Nothing
                GreenFeature = Nothing
                BlueFeature = Nothing
                metadata = Nothing
                field = Nothing
                rowSubtypes = Nothing
                assignSplit = Nothing
                topoOp = Nothing
                bIntersect = Nothing
                xPts = Nothing
                feature = Nothing
                feature2 = Nothing
                spaFilt = Nothing
                geomEnvironment = Nothing
                line = Nothing
                drawnLine = Nothing
                mainSegmentCol = Nothing
                topoOp = Nothing
                application = Nothing
                mxDoc = Nothing
                map = Nothing
                fireFeatureLayer = Nothing
            End Using

        Catch ex As Exception
            LogError(ex.ToString)
            ' An exception after StartOperation rolls back the partial split, including any
            ' features already created and the deletion of the original.
            If (tOperationStarted) Then mEditor.AbortOperation()
        Finally
            If assignSplit IsNot Nothing Then assignSplit.Dispose()
        End Try
    End Sub  'end SplitFireLine

    Private Sub ClearLines()
        Try
            Dim application As IApplication = mMXApp
            Dim pBasicGC As IGraphicsContainer
            Dim mxDoc As IMxDocument = CType(application.Document, IMxDocument)
            ' Elements are deleted by reference, so only the exact objects held in mGreenGraphic
            ' and mBlueGraphic are removed and other graphics on the layer stay.
            pBasicGC = CType(mxDoc.FocusMap.BasicGraphicsLayer, IGraphicsContainer)

            If pBasicGC IsNot Nothing Then
                If mGreenGraphic IsNot Nothing Then
                    pBasicGC.DeleteElement(mGreenGraphic)
                End If

                If mBlueGraphic IsNot Nothing Then
                    pBasicGC.DeleteElement(mBlueGraphic)
                End If
            End If

            application = Nothing
            mxDoc = Nothing
            pBasicGC = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a solid line element 4 points wide in the given RGB colour, for example (0, 255, 0)
    ''' for green. It adds the element to the editor map's graphics container and returns it so the
    ''' caller can delete it later, or returns Nothing if the map is not a graphics container or any
    ''' step throws.
    ''' </summary>
    Private Function DrawLinePart(ByVal LineGeometry As IGeometry, ByVal Red As Integer, ByVal Green As Integer, ByVal Blue As Integer) As IElement
        Try
            Dim graphicElement As IElement = Nothing
            Dim gc As IGraphicsContainer
            Dim lineEl As ILineElement = New LineElement
            Dim lineSym As ISimpleLineSymbol = New SimpleLineSymbol
            Dim myColor As IRgbColor = New RgbColor

            With myColor
                .Red = Red
                .Green = Green
                .Blue = Blue
            End With

            lineSym.Color = myColor
            lineSym.Style = esriSimpleLineStyle.esriSLSSolid
            lineSym.Width = 4
            lineEl.Symbol = lineSym

            graphicElement = lineEl
            graphicElement.Geometry = LineGeometry

            gc = TryCast(mEditor.Map, IGraphicsContainer)
            If Not gc Is Nothing Then
                ' Adding the element does not redraw the view; SplitFireLine refreshes the active
                ' view after drawing both parts.
                gc.AddElement(graphicElement, 0)
                DrawLinePart = graphicElement
            Else
                DrawLinePart = Nothing
            End If
        Catch ex As Exception
            LogError(ex.ToString)
            DrawLinePart = Nothing
        End Try
    End Function
End Class
