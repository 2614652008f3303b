' Implements an ArcMap editing tool that fills a hole ("island") in a fire perimeter polygon using
' a shape the user draws around it. Each mouse click adds a vertex to a rubber-band polygon sketch
' held in mPolyFeedback, and mouse moves redraw the sketch up to the cursor. A double-click
' finishes the sketch and runs one edit operation. That operation finds the single perimeter
' polygon containing the sketch outline, deletes the sector and assignment-break features inside
' the sketch, and unions the sketch into the perimeter. Escape, deactivation or any failure
' discards the sketch, and a failure also aborts the edit operation.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoDatabaseDistributed
Imports ESRI.ArcGIS.Editor

Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports stdole


Public NotInheritable Class toolRemoveIsland
    Inherits BaseTool

    'Constructor
    Public Sub New()
        MyBase.New()
        m_caption = "Remove Island"
        m_message = "Remove an island from a FIMT fire polygon by drawing around it."
        m_toolTip = "Remove Island"
        m_name = "FIMTEditingNET_cmdRemoveIsland"

        ' Loads the cursor from an embedded resource named after the class plus ".cur". If that
        ' resource is missing, the exception is only traced, so construction still succeeds and
        ' the tool keeps its default cursor.
        Try
            Dim bmpName As String = Me.GetType().Name + ".bmp"
            m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name + ".cur")
        Catch ex As System.Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Private m_application As IApplication
    Private mMXApp As IMxApplication
    Private mpLoc As ESRI.ArcGIS.Geometry.IPoint

    ''' <summary>
    ''' Saves the hook both as IApplication and as IMxApplication. The shared g_App is set only if
    ''' nothing has set it yet. The tool can only be enabled when the host is ArcMap.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = hook
            mMXApp = TryCast(m_application, IMxApplication)
            If g_App Is Nothing Then g_App = m_application

            'Determines if the tool is supported on the host.
            If TypeOf hook Is IMxApplication Then m_enabled = True Else m_enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs a chain of checks in which each step runs only if the previous one passed: a FIMT
    ''' workspace exists, an edit session is active, and the FirePerimeter, PerimeterSector and
    ''' AssignmentBreak layers are all present and editable. As a side effect it refreshes the
    ''' shared g_HasFimtWorkSpace and g_IsEditing flags. Any exception, for example GetFIMTLayerInfo
    ''' returning Nothing, disables the tool rather than reaching the host.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Dim Result As Boolean = MyBase.Enabled
                If Result = True Then
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    Result = g_HasFimtWorkSpace
                End If
                If Result = True Then
                    g_IsEditing = EditInProgress(m_application)
                    Result = g_IsEditing
                End If
                If Result = True Then
                    Dim fimtOutInfo As clsFIMTLayerInfo

                    'Check if FirePerimeter layer is available and editable.
                    fimtOutInfo = GetFIMTLayerInfo(mMXApp, "FirePerimeter")
                    Result = Not fimtOutInfo.CurrentLayer Is Nothing
                    If Result = True Then Result = LayerIsEditable(fimtOutInfo.CurrentLayer)

                    'Check if PerimeterSector layer is available and editable.
                    If Result = True Then
                        fimtOutInfo = GetFIMTLayerInfo(mMXApp, "PerimeterSector")
                        Result = Not fimtOutInfo.CurrentLayer Is Nothing
                        If Result = True Then Result = LayerIsEditable(fimtOutInfo.CurrentLayer)
                    End If

                    'Check if AssignmentBreak layer is available and editable.
                    If Result = True Then
                        fimtOutInfo = GetFIMTLayerInfo(mMXApp, "AssignmentBreak")
                        Result = Not fimtOutInfo.CurrentLayer Is Nothing
                        If Result = True Then Result = LayerIsEditable(fimtOutInfo.CurrentLayer)
                    End If
                End If

                Return Result
            Catch ex As System.Exception
                Return False
            End Try
        End Get
    End Property


    'ICommand Methods
    Public Overrides Sub OnClick()
    End Sub


    ''' <summary>
    ''' Holds the in-progress sketch, shared by the mouse, double-click, key, refresh and deactivate
    ''' handlers. Nothing means no sketch is being drawn, and every path that ends a sketch resets
    ''' it to Nothing so the next click starts a new one.
    ''' </summary>
    Private mPolyFeedback As INewPolygonFeedback
    ''' <summary>
    ''' Each click is converted from screen pixels to map coordinates. The first click creates the
    ''' feedback and starts it, and the following clicks add vertices.
    ''' </summary>
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            'Set the geometric and text selection feedback properties.
            Dim rgbColor As ESRI.ArcGIS.Display.IRgbColor
            rgbColor = New RgbColor
            With rgbColor
                .Red = 255
                .Green = 0
                .Blue = 0
            End With

            'Gets the current mouse location and saves it in a point.
            Dim tempP As ESRI.ArcGIS.Geometry.IPoint = CreatePoint(mMXApp, X, Y)

            'If first time through then Instantiate and start polygon feedback
            If mPolyFeedback Is Nothing Then
                ' The feedback is bound to the active view's screen display and drawn as a 1-pixel
                ' red dotted line. The colour object is built on every click but only applied
                ' here, on the first one.
                mPolyFeedback = New NewPolygonFeedback
                mPolyFeedback.Display = GetActiveDisplay(mMXApp)

                Dim lineSymbol As ISimpleLineSymbol = mPolyFeedback.Symbol
                Dim color As IColor = rgbColor
                With lineSymbol
                    .Color = color
                    .Width = 1
                    .Style = esriSimpleLineStyle.esriSLSDot
                End With

                'Start the polygon feedback at the current mouse location.
                mPolyFeedback.Start(tempP)
                ' Returns after Start so the first click is not also added as a second vertex at
                ' the same spot.
                Return
            End If

            'Add another vertex to the polygon feedback.
            mPolyFeedback.AddPoint(tempP)
        Catch ex As System.Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Before the first click there is no feedback, so moves are ignored. After that, each move
    ''' drags the trailing segment to the cursor.
    ''' </summary>
    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            'If the feedback has been initialized then move the feedback to the current mouse location.
            If Not mPolyFeedback Is Nothing Then
                Dim tempP As ESRI.ArcGIS.Geometry.IPoint = CreatePoint(mMXApp, X, Y)
                mPolyFeedback.MoveTo(tempP)
            End If
        Catch ex As System.Exception
            LogError(ex.ToString)
            SyncWarning()
        End Try
    End Sub


    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub


    ''' <summary>
    ''' Finishes the sketch and applies the island removal as a single undoable edit operation. If
    ''' no sketch is in progress, nothing happens. appUndoneFirst records whether StartOperation has
    ''' run, so the Catch aborts only an operation that was actually opened.
    ''' </summary>
    Public Overrides Sub OnDblClick()
        MyBase.OnDblClick()

        Dim appUndoneFirst As Boolean = False
        Dim appEd As IEditor = GetEditor()
        Dim appUpdate As IFirePerimeterUpdate = GetPerimeterUpdate()
        Dim PerimId As Integer
        Dim perimeterGeom As IGeometry

        Try
            Dim app As ESRI.ArcGIS.Framework.IApplication

            appUndoneFirst = False

            Dim layer As IFeatureLayer = Nothing

            'Make a reference to the perimeter polygon feature class that we want to edit.
            Dim perimFC As IFeatureClass = Nothing
            Dim sectorLayer As IFeatureLayer = Nothing
            Dim sectorFC As IFeatureClass = Nothing
            Dim assignBreaksLayer As IFeatureLayer = Nothing
            Dim assignBreaksFC As IFeatureClass = Nothing
            Dim assignBreaksTable As ITable = Nothing
            Dim perimCursor As IFeatureCursor = Nothing
            Dim sectorCursor As IFeatureCursor = Nothing
            Dim assignBreaksCursor As IFeatureCursor = Nothing
            Dim perimPolyFeat As IFeature
            Dim sectorFeat As IFeature
            Dim assignBreaksFeat As IFeature
            Dim fimtOutInfo As clsFIMTLayerInfo
            Dim fimtActvMap As IMap
            Dim spatFilter As ISpatialFilter

            'Set the pointer to the current document.
            app = mMXApp
            Dim doc As IMxDocument = app.Document

            Using comReleaser As New ESRI.ArcGIS.ADF.ComReleaser()

                Dim topoOp As ITopologicalOperator

                If Not mPolyFeedback Is Nothing Then

                    'Query the current polygon feature.
                    Dim polygon As IPolygon
                    ' Stop ends the rubber-band display and returns the drawn polygon. The polygon
                    ' is given the map's spatial reference, because the sketch points came from
                    ' the map display.
                    polygon = mPolyFeedback.Stop

                    fimtActvMap = doc.FocusMap
                    polygon.SpatialReference = fimtActvMap.SpatialReference

                    'Find the feature class for the FirePerimeter layer.
                    fimtOutInfo = GetFIMTLayerInfo(mMXApp, "FirePerimeter")
                    If Not fimtOutInfo Is Nothing Then
                        layer = fimtOutInfo.CurrentLayer
                        If Not layer Is Nothing Then perimFC = layer.FeatureClass
                    End If

                    ' Each missing layer stops the tool with a message and discards the sketch,
                    ' before any edit operation is opened.
                    If perimFC Is Nothing Then
                        MsgBox("The perimeter polygon feature class was not found" + vbNewLine + _
                                "in the current map.  Please add it and try again.", MsgBoxStyle.Critical, "Remove Island")
                        mPolyFeedback = Nothing
                        Exit Sub
                    End If

                    'Find the feature class for the PerimeterSector layer
                    fimtOutInfo = GetFIMTLayerInfo(mMXApp, "PerimeterSector")
                    If Not fimtOutInfo Is Nothing Then
                        sectorLayer = fimtOutInfo.CurrentLayer
                        If Not sectorLayer Is Nothing Then sectorFC = sectorLayer.FeatureClass
                    End If

                    If sectorFC Is Nothing Then
                        MsgBox("The sector line feature class was not found" + vbNewLine + _
                                "in the current map.  Please add it and try again.", MsgBoxStyle.Critical, "Remove Island")
                        mPolyFeedback = Nothing
                        Exit Sub
                    End If

                    'Find the feature class for the AssignmentBreak layer.
                    fimtOutInfo = GetFIMTLayerInfo(mMXApp, "AssignmentBreak")
                    If Not fimtOutInfo Is Nothing Then
                        assignBreaksLayer = fimtOutInfo.CurrentLayer
                        If Not assignBreaksLayer Is Nothing Then assignBreaksFC = assignBreaksLayer.FeatureClass
                    End If

                    If assignBreaksFC Is Nothing Then
                        MsgBox("The assignment breaks feature class was not found" + vbNewLine + _
                                "in the current map.  Please add it and try again.", MsgBoxStyle.Critical, "Remove Island")
                        mPolyFeedback = Nothing
                        Exit Sub
                    End If

                    'Simplify the drawn polygon in case the user draws an invalid polygon.
                    topoOp = polygon
                    If (topoOp.IsSimple = False) Then
                        topoOp.Simplify()
                    End If

                    'Project if necessary.
                    ProjectGeomToFC(polygon, perimFC)

                    topoOp = polygon
                    If (topoOp.IsSimple = False) Then
                        topoOp.Simplify()
                    End If

                    '*************************
                    'Make sure we have just one
                    'perimeter to work with.
                    '*************************
                    Dim boundaryGeoBag As IGeometry
                    ' The sketch's boundary is a polyline. With esriSpatialRelWithin, a perimeter
                    ' feature matches only if that whole outline lies inside its shape. An outline
                    ' that crosses the outer edge or any island's edge therefore matches nothing.
                    boundaryGeoBag = topoOp.Boundary()

                    spatFilter = New SpatialFilter
                    With spatFilter
                        .Geometry = boundaryGeoBag
                        .GeometryField = perimFC.ShapeFieldName
                        .SpatialRel = esriSpatialRelEnum.esriSpatialRelWithin
                    End With

                    Dim numPerimFeats As Integer
                    assignBreaksTable = CType(perimFC, ITable)

                    ' The perimeter class is counted through its ITable interface. There must be
                    ' exactly one match. Zero means the sketch is not fully inside a perimeter.
                    ' Two or more means it lies where overlapping perimeters cannot be told apart.
                    numPerimFeats = assignBreaksTable.RowCount(spatFilter)

                    If numPerimFeats = 0 Then
                        MsgBox("The operation could not be completed because the" & vbNewLine & _
                                "drawn area is not completely inside a perimeter polygon." & vbNewLine & vbNewLine & _
                                "Make sure the drawn area is inside a polygon and" & vbNewLine & _
                                "does not intersect the boundary of any of its islands.", _
                                MsgBoxStyle.Information, "Remove Island")
                        mPolyFeedback = Nothing
                        Exit Sub
                    ElseIf numPerimFeats > 1 Then
                        MsgBox("The perimeter polygon you want to modify could not " & vbNewLine & _
                                "be determined because the drawn area is completely within" & vbNewLine & _
                                "the area where two or more perimeter polygons overlap.", _
                                MsgBoxStyle.Information, "Remove Island")
                        mPolyFeedback = Nothing
                        Exit Sub
                    End If

                    '*************************
                    'Fetch the perimeter in which to delete interior
                    'polygons OR the perimeter with which to union the
                    'drawn polygon graphic.
                    '**************************
                    perimCursor = perimFC.Search(spatFilter, False)
                    comReleaser.ManageLifetime(perimCursor)
                    perimPolyFeat = perimCursor.NextFeature
                    PerimId = perimPolyFeat.OID
                    perimeterGeom = perimPolyFeat.ShapeCopy

                    'Start an edit operation
                    appEd.StartOperation()
                    appUndoneFirst = True

                    'Disable perimeter updates.
                    If Not appUpdate Is Nothing Then appUpdate.Enabled = False

                    '******************************
                    'Delete perimeter sectors.
                    '******************************
                    spatFilter = New SpatialFilter
                    With spatFilter
                        .Geometry = polygon
                        .WhereClause = "PerimeterID = " & PerimId
                        .GeometryField = sectorFC.ShapeFieldName
                        .SpatialRel = esriSpatialRelEnum.esriSpatialRelContains
                    End With


                    sectorCursor = sectorFC.Search(spatFilter, False)
                    comReleaser.ManageLifetime(sectorCursor)
                    sectorFeat = sectorCursor.NextFeature
                    While Not sectorFeat Is Nothing
                        sectorFeat.Delete()
                        sectorFeat = sectorCursor.NextFeature
                    End While

                    '******************************
                    'Delete all assignment breaks in the perimeter.
                    '******************************
                    spatFilter.GeometryField = sectorFC.ShapeFieldName
                    assignBreaksCursor = assignBreaksFC.Search(spatFilter, False)
                    comReleaser.ManageLifetime(assignBreaksCursor)
                    assignBreaksFeat = assignBreaksCursor.NextFeature
                    While Not assignBreaksFeat Is Nothing
                        assignBreaksFeat.Delete()
                        assignBreaksFeat = assignBreaksCursor.NextFeature
                    End While

                    'Union the perimeter with the drawn polygon to remove the island.
                    Dim unionPoly As IPolygon
                    ' Because the sketch encloses the hole, the union fills it. Example: a
                    ' perimeter with one square hole and a sketch drawn around that square gives
                    ' the same outer ring with no interior ring, and any other holes are
                    ' untouched. Parts of the sketch already inside the polygon add no area.
                    topoOp = perimeterGeom
                    unionPoly = topoOp.Union(polygon)
                    topoOp.Simplify()

                    'Modify the perimeter
                    perimPolyFeat.Shape = unionPoly
                    ' Store writes the new shape inside the open edit operation. StopOperation
                    ' then commits the deletions and the reshape as one undo step labelled "Remove
                    ' Island".
                    perimPolyFeat.Store()

                    'Stop the edit operation.
                    appEd.StopOperation("Remove Island")

                    'Turn on perimeter and break updates if they were turned off.
                    If Not appUpdate Is Nothing Then
                        appUpdate.Enabled = True
                    End If

                    'Clean up
                    mPolyFeedback = Nothing

                    layer = Nothing
                    sectorLayer = Nothing
                    assignBreaksLayer = Nothing
                    assignBreaksTable = Nothing

                    ' Refresh redraws the whole view so the dotted sketch and the old shapes are
                    ' cleared from the screen.
                    doc.ActiveView.Refresh()
                End If
            End Using
        Catch ex As System.Exception
            ' Undoes any deletes already made in this attempt and closes the sketch. Perimeter
            ' updates are turned back on even if the failure happened before they were turned off.
            If appUndoneFirst AndAlso Not appEd Is Nothing Then appEd.AbortOperation()
            If Not mPolyFeedback Is Nothing Then mPolyFeedback.Stop()
            If Not appUpdate Is Nothing Then
                appUpdate.Enabled = True
            End If

            mPolyFeedback = Nothing
            SyncWarning()
            LogError(ex.ToString)
        End Try
    End Sub


    'Use this property to dispose the sketch.
    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer)
        MyBase.OnKeyDown(keyCode, Shift)
        Try
            If keyCode = 27 Then
                If Not mPolyFeedback Is Nothing Then
                    mPolyFeedback.Stop()
                    mPolyFeedback = Nothing
                End If
            End If
        Catch ex As System.Exception
            LogError(ex.ToString)
            SyncWarning()
        End Try
    End Sub

    ''' <summary>
    ''' When the host repaints the display, the sketch is redrawn on the given device context so it
    ''' does not disappear partway through drawing.
    ''' </summary>
    Public Overrides Sub Refresh(ByVal hDC As Int32)
        Try
            If Not mPolyFeedback Is Nothing Then mPolyFeedback.Refresh(hDC)
            MyBase.Refresh(hDC)
        Catch ex As System.Exception
            LogError(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Switching to another tool discards any unfinished sketch, so returning to this tool starts
    ''' fresh. The base class result is returned even if stopping the sketch fails.
    ''' </summary>
    Public Overrides Function Deactivate() As Boolean
        Try
            If Not mPolyFeedback Is Nothing Then
                mPolyFeedback.Stop()
                mPolyFeedback = Nothing
            End If
        Catch ex As System.Exception
            LogError(ex.ToString)
        End Try
        Return MyBase.Deactivate()
    End Function

    ''' <summary>
    ''' Gets the active view's screen display from the current document. This is used both for
    ''' drawing the feedback and for converting coordinates. It returns Nothing if the document or
    ''' view cannot be read.
    ''' </summary>
    Private Function GetActiveDisplay(ByRef MXApp As IMxApplication) As IScreenDisplay
        Try
            'Set the pointer to the current document.
            Dim app As ESRI.ArcGIS.Framework.IApplication = mMXApp
            Dim doc As IMxDocument = app.Document

            Return doc.ActiveView.ScreenDisplay
        Catch ex As System.Exception
            LogError(ex.ToString)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Converts device pixel coordinates into a map point through the display transformation. It
    ''' returns Nothing if the display cannot be obtained.
    ''' </summary>
    Private Function CreatePoint(ByRef MXApp As IMxApplication, ByVal X As Integer, ByVal Y As Integer) As ESRI.ArcGIS.Geometry.IPoint
        Try
            Dim screenDisp As IDisplay = GetActiveDisplay(mMXApp)

            Return screenDisp.DisplayTransformation.ToMapPoint(X, Y)
        Catch ex As System.Exception
            LogError(ex.ToString)
            Return Nothing
        End Try
    End Function
End Class
