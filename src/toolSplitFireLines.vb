' An ArcMap editing tool that splits one fireline feature in two along a cut the user draws with
' two clicks. OnClick arms the tool, and OnMouseDown stores the start point and then the end
' point. Between the two clicks, OnMouseMove draws a rubber-band line. The second click runs
' SplitFireLine and then re-arms the tool. SplitFireLine checks that the cut crosses exactly one
' feature at exactly one place, cuts that feature, and shows the two parts as green and blue
' graphics. It then asks for a type for each part and, inside one edit operation, creates the two
' new features and deletes the original. The point, feedback and graphic fields are shared state
' that ResetTool and ClearLines tear down.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
''' <summary>
''' A two-click tool whose behaviour is driven by mState and the shared point and graphic fields
''' below.
''' </summary>
Public NotInheritable Class toolSplitFireLines
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseTool

    'enum to handle the current editing state
    Private Enum ToolState
        ''' <summary>
        ''' Waiting for the first click. OnClick, Escape and a finished cut all return the tool to
        ''' this state.
        ''' </summary>
        StateFirstPt = 1
        ''' <summary>
        ''' The start point is recorded, so mouse moves draw feedback and the next click completes
        ''' the cut.
        ''' </summary>
        StateSecondPt = 2
        ''' <summary>
        ''' Mouse clicks and Escape are ignored. This state is set by OnCreate and Deactivate.
        ''' </summary>
        StateInactive = 3
    End Enum

    ''' <summary>
    ''' Seeds g_App and supplies the owner window handle for the split dialog.
    ''' </summary>
    Private m_application As IApplication

    'A reference to a MxApplication obect
    Private mMxApp As ESRI.ArcGIS.ArcMapUI.IMxApplication
    'A reference to the ArcMap Editor object
    Private mEditor As ESRI.ArcGIS.Editor.IEditor
    Const BITMAP_NAME As String = "BMPSPLIT"
    Const CURSOR_NAME As String = "CURSPLIT"
    ''' <summary>
    ''' Used as the caption, tooltip, message-box title and dialog title, and as the name of the
    ''' edit operation.
    ''' </summary>
    Const TOOL_NAME As String = "Split Fireline"

    ''' <summary>
    ''' Set by the first click of a cut and cleared by ResetTool.
    ''' </summary>
    Private mStartPoint As ESRI.ArcGIS.Geometry.IPoint 'store the startpoint of the cut
    ''' <summary>
    ''' Set by the second click just before SplitFireLine reads it.
    ''' </summary>
    Private mEndPoint As ESRI.ArcGIS.Geometry.IPoint 'store the endpoint of the cut
    Private mState As ToolState ' state which controls the toolbar behavior
    ''' <summary>
    ''' Created lazily on the first mouse move after the first click, and stopped either on the
    ''' second click or in ResetTool.
    ''' </summary>
    Private mFeedback As ESRI.ArcGIS.Display.INewLineFeedback
    ''' <summary>
    ''' Elements in the map's basic graphics layer. ClearLines must delete them before these fields
    ''' are set to Nothing, or they stay drawn on the map.
    ''' </summary>
    Private mGreenGraphic As ESRI.ArcGIS.Carto.ILineElement 'drawing of old fireline past the cut
    Private mBlueGraphic As ESRI.ArcGIS.Carto.ILineElement 'drawing of new fireline from the cut

    Public Sub New()
        MyBase.New()
        'create variable to store reason that bitmap or cursor failed (whichever caused constructor to fail).
        Dim sFailedItem As String = "Bitmap"

        m_category = "Editing"
        m_caption = TOOL_NAME
        m_message = "Split a single FIMT fireline into two."
        m_toolTip = TOOL_NAME
        m_name = "FIMTEditingNET_SplitFireline"                 'unique id, non-localizable (e.g. "MyCategory_ArcMapAddin_MyToolName")

        Try
            'Load resources
            sFailedItem = "Cursor"
            ' The cursor is loaded from an embedded resource named after the class. A failure is
            ' only written to the trace, and construction carries on.
            m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name + ".cur")
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Split Fireline Invalid " & sFailedItem)
        End Try

    End Sub

#Region "Overridden Class Methods"

    ''' <summary>
    ''' Occurs when this tool is created
    ''' </summary>
    ''' <param name="hook">Instance of the application</param>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try
            ' g_App is set only by the first tool created with a hook. The tool is enabled only
            ' when the hook is an ArcMap application.
            If hook IsNot Nothing Then
                m_application = CType(hook, IApplication)
                If g_App Is Nothing Then
                    g_App = m_application
                End If

                'Disable if it is not ArcMap
                If TypeOf hook Is IMxApplication Then
                    m_enabled = True
                Else
                    m_enabled = False
                End If
            End If

            ' mMxApp stays Nothing for a non-ArcMap hook. Starting in the inactive state means
            ' clicks do nothing until OnClick.
            mMxApp = TryCast(hook, ESRI.ArcGIS.ArcMapUI.IMxApplication)
            mEditor = GetEditor()
            mState = ToolState.StateInactive
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                ' Each check runs only if the previous one passed, so the later and more expensive
                ' layer checks are skipped once one fails. Any exception disables the tool.
                Dim bEnabled As Boolean = MyBase.Enabled
                If bEnabled Then
                    bEnabled = EditInProgress(mMxApp)
                End If
                If bEnabled Then
                    bEnabled = HasFimtWorkspace()
                End If
                If bEnabled Then
                    Dim pFimtLayerInfo As clsFIMTLayerInfo = GetFIMTLayerInfo(mMxApp, "FireLine")
                    ' With no FireLine layer info, the tool is disabled outright.
                    If pFimtLayerInfo Is Nothing Then
                        Return False
                    End If
                    bEnabled = Not pFimtLayerInfo.CurrentLayer Is Nothing
                    If bEnabled Then
                        bEnabled = LayerIsEditable(pFimtLayerInfo.CurrentLayer)
                    End If
                    If bEnabled Then
                        bEnabled = LayerHasFeatures(pFimtLayerInfo.CurrentLayer)
                    End If
                    If bEnabled Then
                        bEnabled = IsRightFeatureType(mMxApp, 3)
                    End If
                End If
                Return bEnabled
            Catch ex As Exception
                LogError(ex.ToString)
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Occurs when this tool is clicked
    ''' </summary>
    Public Overrides Sub OnClick()
        Try
            ' Clears anything left from an earlier cut before waiting for a new first click.
            ResetTool()
            mState = ToolState.StateFirstPt
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            If mState = ToolState.StateInactive Then Exit Sub
            Dim pPoint As ESRI.ArcGIS.Geometry.IPoint
            pPoint = New ESRI.ArcGIS.Geometry.PointClass
            ' Turns the pixel position into map coordinates using the editor's display
            ' transformation.
            pPoint = mEditor.Display.DisplayTransformation.ToMapPoint(X, Y)
            If mState = ToolState.StateFirstPt Then
                mStartPoint = pPoint
                mState = ToolState.StateSecondPt
            Else
                mEndPoint = pPoint
                ' The rubber-band line is stopped and dropped before the split, so it is not left
                ' drawn while the dialog is open.
                If mFeedback IsNot Nothing Then
                    mFeedback.Stop()
                    mFeedback = Nothing
                End If
                SplitFireLine()
                ' Runs whether the split succeeded, was refused or was cancelled. It removes the
                ' preview graphics and re-arms the tool for another cut.
                ResetTool()
                mState = ToolState.StateFirstPt
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            If mState = ToolState.StateSecondPt Then
                ' Feedback is anchored at the start point once. Later moves only drag its free
                ' end.
                If mFeedback Is Nothing Then
                    mFeedback = New ESRI.ArcGIS.Display.NewLineFeedbackClass
                    mFeedback.Display = mEditor.Display
                    mFeedback.Start(mStartPoint)
                End If
                Dim pPoint As ESRI.ArcGIS.Geometry.IPoint
                pPoint = mEditor.Display.DisplayTransformation.ToMapPoint(X, Y)
                mFeedback.MoveTo(pPoint)
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub

    Public Overrides Function Deactivate() As Boolean
        Try
            ResetTool()
            'Set tool state
            mState = ToolState.StateInactive
            ' Returns True even after an error, so the framework can always switch away from this
            ' tool.
            Return True
        Catch ex As Exception
            LogError(ex.ToString)
            Return True
        End Try
    End Function

    Public Overrides Sub OnKeyDown(keyCode As Integer, Shift As Integer)
        Try
            'press esc to reset
            If mState <> ToolState.StateInactive Then
                ' Escape starts the cut over without leaving the tool.
                If keyCode = 27 Then 'key = Escape
                    ResetTool()
                    mState = ToolState.StateFirstPt
                End If
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Builds a cut line from the two clicked points, validates it against the FireLine layer, and
    ''' replaces the crossed feature with its two cut parts. Every early Exit Sub leaves the data
    ''' unedited.
    ''' </summary>
    Private Sub SplitFireLine()

        ' Tracks whether StartOperation has run, so the handler aborts only an operation that is
        ' actually open.
        Dim bInEditOperation As Boolean = False
        Try
            ' The feature cursor registered below is released when the Using block ends, including
            ' on the early Exit Sub paths.
            Using comReleaser As New ESRI.ArcGIS.ADF.ComReleaser
                Dim pFLayer As IFeatureLayer = Nothing

                'get selected features in the fireline layer
                Dim pFimtLayerInfo As clsFIMTLayerInfo = GetFIMTLayerInfo(mMxApp, "FireLine")
                pFLayer = pFimtLayerInfo.CurrentLayer
                If pFLayer Is Nothing Then
                    Exit Sub
                End If

                Dim pFClass As IFeatureClass = pFLayer.FeatureClass
                EnableLargeFeatureEditing(pFClass)

                Dim pPolyline As IPolyline = Nothing
                Dim pCutLine As ILine
                pCutLine = New Line
                pCutLine.PutCoords(mStartPoint, mEndPoint)

                'Generates an esriShapePolyline geometry object.
                Dim pGeometryFactory As IGeometryFactory
                pGeometryFactory = New GeometryEnvironment
                ' The polyline starts empty and gets the cut segment. Its spatial reference is
                ' taken from the display so that the projection into the feature class's
                ' coordinate system has a source to work from.
                pGeometryFactory.CreateEmptyGeometryByESRIType(esriShapeType.esriShapePolyline, pPolyline)

                Dim pSegColl As ISegmentCollection
                pSegColl = pPolyline
                pSegColl.AddSegment(pCutLine)
                pPolyline.SpatialReference = mEditor.Display.DisplayTransformation.SpatialReference

                'project it into line feature class CS
                ProjectGeomToFC(pPolyline, pFClass)

                'simplify the cutting line
                Dim pSlashTopO As ITopologicalOperator
                pSlashTopO = pPolyline
                pSlashTopO.Simplify()

                Dim pApp As IApplication
                pApp = mMxApp

                Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
                pMxDoc = pApp.Document
                Dim pMap As ESRI.ArcGIS.Carto.IMap
                pMap = pMxDoc.FocusMap

                Dim pSelectionEvents As ESRI.ArcGIS.Carto.ISelectionEvents
                pSelectionEvents = pMap
                Dim pFIMTFeatSel As ESRI.ArcGIS.Carto.IFeatureSelection
                pFIMTFeatSel = pFLayer
                ' Both the layer selection and the map selection are cleared and their change
                ' events raised, so the selection display is updated before the split.
                pFIMTFeatSel.Clear()
                pFIMTFeatSel.SelectionChanged()

                pMap.ClearSelection()
                pSelectionEvents.SelectionChanged()

                Dim pSpatialFilter As New SpatialFilterClass
                Dim pFCur As IFeatureCursor = Nothing


                pSpatialFilter.Geometry = pPolyline
                pSpatialFilter.GeometryField = pFClass.ShapeFieldName
                pSpatialFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
                ' Finds every FireLine feature that the projected cut line touches.
                pFCur = pFClass.Search(pSpatialFilter, False)
                comReleaser.ManageLifetime(pFCur)

                Dim pFeature As IFeature = pFCur.NextFeature
                ' If the cut touches no fireline, the tool beeps and nothing is edited.
                If pFeature Is Nothing Then
                    Beep()
                    Exit Sub
                End If
                pSpatialFilter = Nothing

                Dim pNextFeature As IFeature
                pNextFeature = pFCur.NextFeature
                ' A second hit means the cut touches more than one fireline, so the split is
                ' refused.
                If pNextFeature IsNot Nothing Then
                    MsgBox("Please make make your cut across only one fireline at a time.", MsgBoxStyle.Information, TOOL_NAME)
                    Exit Sub
                Else
                    pNextFeature = Nothing
                End If

                'need to know if the cut goes across the feature only once
                'otherwise don't allow the cut
                Dim pFeatPLine As IPolyline
                pFeatPLine = pFeature.ShapeCopy
                pSlashTopO = pFeatPLine
                pSlashTopO.Simplify()
                Dim pFeatPointColl As IPointCollection
                ' Point-dimension intersection gives the crossing points. For example, a cut
                ' across a bend that meets the line twice gives a count of 2 and is refused.
                pFeatPointColl = pSlashTopO.Intersect(pPolyline, esriGeometryDimension.esriGeometry0Dimension)
                If pFeatPointColl.PointCount <> 1 Then
                    MsgBox("Please cross the fireline at only one location.", MsgBoxStyle.Information, TOOL_NAME)
                    Exit Sub
                End If

                'capture FLType on the fireline
                Dim lTypeFieldIdx As Integer = pFeature.Fields.FindField("FLType")
                Dim lFirelineTypeCode As Integer = 0
                If lTypeFieldIdx > -1 Then
                    If Not IsDBNull(pFeature.Value(lTypeFieldIdx)) Then
                        lFirelineTypeCode = CInt(pFeature.Value(lTypeFieldIdx))
                    End If
                End If

                Dim pFLMetadata As New clsFIMTMetadataNET
                ' Metadata is copied from the original, but the capture date and time are replaced
                ' with now. For example, 2:05 PM is stored as "1405".
                pFLMetadata.GetFeatureMetaData(pFeature)
                pFLMetadata.CaptureDate = Today
                pFLMetadata.CaptureTime = Now.ToString("HHmm")

                'Get Unit Information (non User Field)
                Dim pUnitAssignment As New clsUnitAssignmentDH
                ' The unit assignment is read from the original and marked for update, so that it
                ' is written onto both new features.
                pUnitAssignment.GetFeatureAssignment(GetFIMTWorkspace(), pFeature)
                pUnitAssignment.SetUpdateTrue()

                Dim pInPolyline As IPolyline
                Dim pInSplit As IPolyline
                pInPolyline = Nothing
                pInSplit = Nothing

                pSlashTopO.Simplify()
                ' Cut splits the fireline into the parts on either side of the cut line. The first
                ' output becomes the green part and the second the blue part.
                pSlashTopO.Cut(pPolyline, pInPolyline, pInSplit)

                ' The parts are drawn in green and blue so the user can tell them apart in the
                ' dialog. The refresh and DoEvents paint them before the modal dialog blocks.
                mGreenGraphic = DrawLinePart(pInPolyline, 0, 255, 0)

                mBlueGraphic = DrawLinePart(pInSplit, 0, 0, 255)

                pMxDoc.ActiveView.Refresh()
                System.Windows.Forms.Application.DoEvents()

                Dim frm As New frmSplitFireline
                Dim lGreenCategoryID As Integer
                Dim lBlueCategoryID As Integer

                frm.Hide()
                frm.Text = TOOL_NAME

                ' A type list is handed to the form only when FLType has a coded value domain.
                If lTypeFieldIdx <> -1 Then
                    If TypeOf pFClass.Fields.Field(lTypeFieldIdx).Domain Is ICodedValueDomain Then
                        frm.FirelineTypes = CType(pFClass.Fields.Field(lTypeFieldIdx).Domain, ICodedValueDomain)
                    End If
                End If

                ' Both parts default to the original feature's type.
                frm.GreenType = lFirelineTypeCode
                frm.BlueType = lFirelineTypeCode

                ' The dialog is modal and owned by the ArcMap window. Cancelling exits before any
                ' edit, and the caller's ResetTool removes the preview graphics.
                frm.ShowDialog(New Win32HWNDWrapper(m_application.hWnd))
                If frm.Cancelled Then
                    frm.Dispose()
                    Exit Sub
                End If
                lGreenCategoryID = frm.GreenType
                lBlueCategoryID = frm.BlueType
                frm.Close()
                frm.Dispose()
                frm = Nothing

                ' All creates, updates and the delete share one edit operation, so a single undo
                ' brings back the original feature.
                mEditor.StartOperation()
                bInEditOperation = True

                'create the New greenline
                Dim pFGreen As IFeature
                Dim pFBlue As IFeature
                pFGreen = pFClass.CreateFeature
                pFGreen.Shape = pInPolyline
                ' Defaults are applied first, so the type, metadata and copied attributes written
                ' below override them.
                CType(pFGreen, IRowSubtypes).InitDefaultValues()

                pFBlue = pFClass.CreateFeature
                pFBlue.Shape = pInSplit
                CType(pFBlue, IRowSubtypes).InitDefaultValues()

                'set categories
                If lTypeFieldIdx <> -1 Then 'capture FLType
                    pFGreen.Value(lTypeFieldIdx) = lGreenCategoryID
                    pFBlue.Value(lTypeFieldIdx) = lBlueCategoryID
                End If

                'Capture Metadata
                pFLMetadata.SaveMetadata(pFGreen)
                pUnitAssignment.SaveFeatureAssignment(pFGreen)

                pFLMetadata.SaveMetadata(pFBlue)
                pUnitAssignment.SaveFeatureAssignment(pFBlue)

                'get the Label and LineWidth values
                'same for both green and blue fireline
                Dim lLabelIdx As Integer
                Dim lLineWidthIdx As Integer

                lLabelIdx = pFeature.Fields.FindField("Label")
                lLineWidthIdx = pFeature.Fields.FindField("LineWidth")

                ' Label and LineWidth are copied only when the field exists and the original value
                ' is not null. Otherwise the subtype defaults remain.
                If lLabelIdx <> -1 Then
                    If Not IsDBNull(pFeature.Value(lLabelIdx)) Then
                        pFGreen.Value(lLabelIdx) = pFeature.Value(lLabelIdx)
                        pFBlue.Value(lLabelIdx) = pFeature.Value(lLabelIdx)
                    End If
                End If

                If lLineWidthIdx <> -1 Then
                    If Not IsDBNull(pFeature.Value(lLineWidthIdx)) Then
                        pFGreen.Value(lLineWidthIdx) = pFeature.Value(lLineWidthIdx)
                        pFBlue.Value(lLineWidthIdx) = pFeature.Value(lLineWidthIdx)
                    End If
                End If

                ' Both new features are stored before the original is deleted inside the same
                ' operation.
                pFBlue.Store()
                pFGreen.Store()

                'delete old feature
                pFeature.Delete()
                mEditor.StopOperation(TOOL_NAME)
                bInEditOperation = False

                'Clear Old Drawing from Map
                ClearLines()
                mGreenGraphic = Nothing
                mBlueGraphic = Nothing

                'Refresh Map Display
                pFIMTFeatSel.Clear()
                pFIMTFeatSel.SelectionChanged()
                pSelectionEvents.SelectionChanged()
                pMxDoc.ActiveView.Refresh()
                pFLayer = Nothing
            End Using 'ArcGIS's ManagedComHandle ComReleaser	

            'This needs to be run after each edit operation that ran through the ArcGIS Geodatabase
            'API (not SQL), and as long as it was not within an edit operation.
            RecalculateSpatialIndices()

        Catch ex As Exception
            ' Rolls back any features created or deleted before the failure.
            If bInEditOperation Then
                mEditor.AbortOperation()
            End If
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the points, preview graphics and feedback, and refreshes the view only if something
    ''' was actually drawn. It leaves mState alone, so each caller sets the next state itself.
    ''' </summary>
    Private Sub ResetTool()
        Try
            Dim bRefresh As Boolean = False
            mStartPoint = Nothing
            mEndPoint = Nothing
            ' Must run while the graphic fields still hold their elements.
            ClearLines()

            If mGreenGraphic IsNot Nothing Then
                bRefresh = True
                mGreenGraphic = Nothing
            End If

            If mBlueGraphic IsNot Nothing Then
                bRefresh = True
                mBlueGraphic = Nothing
            End If

            If mFeedback IsNot Nothing Then
                bRefresh = True
                mFeedback.Stop()
                mFeedback = Nothing
            End If

            If bRefresh Then
                Dim pMxDoc As IMxDocument
                Dim pApp As IApplication
                pApp = mMxApp
                pMxDoc = pApp.Document
                pMxDoc.ActiveView.Refresh()
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the green and blue preview elements from the basic graphics layer. The fields are
    ''' left set, so callers set them to Nothing themselves.
    ''' </summary>
    Private Sub ClearLines()
        Try
            Dim pBasicG As IGraphicsContainer
            pBasicG = mEditor.Map.BasicGraphicsLayer
            If mGreenGraphic IsNot Nothing Then
                pBasicG.DeleteElement(mGreenGraphic)
            End If

            If mBlueGraphic IsNot Nothing Then
                pBasicG.DeleteElement(mBlueGraphic)
            End If

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the geometry in a solid 4-wide line element of the given RGB colour, adds it to the
    ''' basic graphics layer, and returns it so it can be deleted later. On error it returns
    ''' Nothing, and ClearLines then skips that element.
    ''' </summary>
    Private Function DrawLinePart(ByRef LineGeometry As IGeometry, ByRef Red As Integer, ByRef Green As Integer, ByRef Blue As Integer) As IElement
        Try
            Dim pLineEle As ILineElement
            pLineEle = New LineElement
            Dim pEle As IElement
            pEle = pLineEle
            pEle.Geometry = LineGeometry

            Dim pRGBColor As IRgbColor
            pRGBColor = New RgbColor
            With pRGBColor
                .Red = Red
                .Green = Green
                .Blue = Blue
            End With

            Dim pLineSym As ISimpleLineSymbol
            pLineSym = New SimpleLineSymbol
            pLineSym.Color = CType(pRGBColor, IColor)
            pLineSym.Style = esriSimpleLineStyle.esriSLSSolid

            pLineSym.Width = 4

            pLineEle.Symbol = CType(pLineSym, ILineSymbol)

            Dim pBasicG As IGraphicsContainer
            pBasicG = mEditor.Map.BasicGraphicsLayer
            ' Adds the element with a z-order of 0.
            pBasicG.AddElement(pEle, 0)
            DrawLinePart = pEle
        Catch ex As Exception
            LogError(ex.ToString)
            DrawLinePart = Nothing
        End Try
    End Function

#End Region

End Class
