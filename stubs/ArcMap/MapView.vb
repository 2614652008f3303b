' Stand-in for the host program: the map view. It hands its mouse and key events to the current
' tool (buttons 1 left, 2 right, 4 middle; x, y in view pixels) and draws plainly: in data view
' the visible layers' features as outlines and dots, selected ones marked, the map's graphic
' elements and the edit sketch; in layout view the page and its elements as boxes and text.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI

Public Class MapView
    Inherits Control

    ''' <summary>
    ''' The page is always drawn 8.5 by 11 units here, whatever page size the layout holds; the host
    ''' takes the page's size from the layout's own page settings.
    ''' </summary>
    Public Const PageWidth As Double = 8.5
    Public Const PageHeight As Double = 11.0

    Private ReadOnly m_app As MxApplication
    Private m_mouse As System.Drawing.Point

    Public Sub New(ByVal application As MxApplication)
        m_app = application
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.Selectable, True)
        BackColor = Color.White
        AddHandler m_app.MxDocument.ActiveViewChanged, AddressOf OnActiveViewChanged
        OnActiveViewChanged()
    End Sub

    ''' <summary>
    ''' The document's view changed (File New or Open, another data frame, data or layout view):
    ''' the page and the focus map fit this view, and a map not yet shown whole is, once it has features.
    ''' </summary>
    Private Sub OnActiveViewChanged()
        ShowPage()
        Dim map As IMap = m_app.MxDocument.FocusMap
        If m_followed.Add(map) Then AddHandler CType(map, IActiveViewEvents_Event).ItemAdded, AddressOf OnItemAdded
        Dim t As DisplayTransformation = Transformation(CType(map, IActiveView))
        t.DeviceWidth = Math.Max(ClientSize.Width, 1) : t.DeviceHeight = Math.Max(ClientSize.Height, 1)
        ShowWhole(map)
        Invalidate()
    End Sub

    ''' <summary>The document's page layout, the first one and each it takes, shows the whole page in this view.</summary>
    Private Sub ShowPage()
        Dim layout As DisplayTransformation = Transformation(CType(m_app.MxDocument.PageLayout, IActiveView))
        If layout IsNot Nothing Then
            layout.BoundsXMin = -0.25 : layout.BoundsYMin = -0.25
            layout.BoundsXMax = PageWidth + 0.25 : layout.BoundsYMax = PageHeight + 0.25
            layout.DeviceWidth = Math.Max(ClientSize.Width, 1) : layout.DeviceHeight = Math.Max(ClientSize.Height, 1)
        End If
    End Sub

    Private Shared Function Transformation(ByVal view As IActiveView) As DisplayTransformation
        If view Is Nothing Then Return Nothing
        Return TryCast(view.ScreenDisplay.DisplayTransformation, DisplayTransformation)
    End Function

    Private ReadOnly Property ActiveTool() As ITool
        Get
            Dim item As CommandItem = TryCast(m_app.CurrentTool, CommandItem)
            If item Is Nothing Then Return Nothing
            Return item.Tool
        End Get
    End Property

    ' ---------------------------------------------------------------- the map's extent

    ''' <summary>The first layer added to an empty view is shown whole, as the host does.</summary>
    Private Sub OnItemAdded(ByVal item As Object)
        If TypeOf item Is ILayer Then ShowWhole(m_app.MxDocument.FocusMap)
        Invalidate()
    End Sub

    ' The maps whose added layers the view follows, and those it has shown whole once.
    Private ReadOnly m_followed As New HashSet(Of IMap)
    Private ReadOnly m_shownWhole As New HashSet(Of IMap)

    Private Sub ShowWhole(ByVal map As IMap)
        If Not m_shownWhole.Contains(map) AndAlso ZoomToFullExtent(map) Then m_shownWhole.Add(map)
    End Sub

    ' What the view showed when it was last drawn: the view, its extent and size.
    Private m_drawn As String

    Private Function Shown() As String
        Dim view As IActiveView = m_app.MxDocument.ActiveView
        Dim t As DisplayTransformation = Transformation(view)
        Return String.Join(" ", Runtime.CompilerServices.RuntimeHelpers.GetHashCode(view), t.BoundsXMin, t.BoundsYMin, t.BoundsXMax, t.BoundsYMax, t.DeviceWidth, t.DeviceHeight)
    End Function

    ''' <summary>Draws again when the view's extent or size changed since it was drawn (the window polls it).</summary>
    Public Sub RedrawIfMoved()
        If Shown() <> m_drawn Then Invalidate()
    End Sub

    ''' <summary>The feature layers of the map, inside group layers too.</summary>
    Public Shared Function FeatureLayers(ByVal map As IMap) As List(Of IFeatureLayer)
        Dim result As New List(Of IFeatureLayer)
        If map Is Nothing Then Return result
        Dim layers As IEnumLayer = map.Layers(Nothing, True)
        Dim layer As ILayer = layers.Next()
        Do While layer IsNot Nothing
            If TypeOf layer Is IFeatureLayer Then result.Add(CType(layer, IFeatureLayer))
            layer = layers.Next()
        Loop
        Return result
    End Function

    Private Shared Function Features(ByVal layer As IFeatureLayer) As List(Of IFeature)
        Dim result As New List(Of IFeature)
        If layer.FeatureClass Is Nothing Then Return result
        ' Every row of the feature class is read. A definition query set on the layer is not
        ' applied in this stub, whereas the host draws, and zooms to, only the rows that meet it.
        Dim cursor As IFeatureCursor = layer.FeatureClass.Search(Nothing, False)
        Dim feature As IFeature = cursor.NextFeature()
        Do While feature IsNot Nothing
            result.Add(feature)
            feature = cursor.NextFeature()
        Loop
        Return result
    End Function

    ''' <summary>Shows all features of the visible layers; False when there are none.</summary>
    Public Shared Function ZoomToFullExtent(ByVal map As IMap) As Boolean
        Dim found As Boolean
        Dim x0 As Double = Double.MaxValue, y0 As Double = Double.MaxValue
        Dim x1 As Double = Double.MinValue, y1 As Double = Double.MinValue
        For Each layer In FeatureLayers(map)
            If Not layer.Visible Then Continue For
            For Each feature In Features(layer)
                If feature.Shape Is Nothing Then Continue For
                Dim e As IEnvelope = feature.Shape.Envelope
                If e Is Nothing OrElse Double.IsNaN(e.XMin) Then Continue For
                found = True
                x0 = Math.Min(x0, e.XMin) : y0 = Math.Min(y0, e.YMin)
                x1 = Math.Max(x1, e.XMin + e.Width) : y1 = Math.Max(y1, e.YMin + e.Height)
            Next
        Next
        If Not found Then Return False
        Dim pad As Double = Math.Max(Math.Max(x1 - x0, y1 - y0) * 0.05, 1)
        Dim t As DisplayTransformation = Transformation(CType(map, IActiveView))
        t.BoundsXMin = x0 - pad : t.BoundsYMin = y0 - pad
        t.BoundsXMax = x1 + pad : t.BoundsYMax = y1 + pad
        Return True
    End Function

    ' ---------------------------------------------------------------- events to the current tool

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        For Each view As IActiveView In {CType(m_app.MxDocument.FocusMap, IActiveView), CType(m_app.MxDocument.PageLayout, IActiveView)}
            Dim t As DisplayTransformation = Transformation(view)
            If t IsNot Nothing Then
                t.DeviceWidth = Math.Max(ClientSize.Width, 1)
                t.DeviceHeight = Math.Max(ClientSize.Height, 1)
            End If
        Next
        Invalidate()
    End Sub

    Private Shared Function ButtonCode(ByVal buttons As MouseButtons) As Integer
        Dim code As Integer = 0
        If (buttons And MouseButtons.Left) <> 0 Then code = code Or 1
        If (buttons And MouseButtons.Right) <> 0 Then code = code Or 2
        If (buttons And MouseButtons.Middle) <> 0 Then code = code Or 4
        Return code
    End Function

    Private Shared Function ShiftCode() As Integer
        Dim code As Integer = 0
        If (Control.ModifierKeys And Keys.Shift) <> 0 Then code = code Or 1
        If (Control.ModifierKeys And Keys.Control) <> 0 Then code = code Or 2
        If (Control.ModifierKeys And Keys.Alt) <> 0 Then code = code Or 4
        Return code
    End Function

    Private Sub Dispatch(ByVal action As Action(Of ITool))
        Dim tool As ITool = ActiveTool
        If tool Is Nothing Then Exit Sub
        Try
            action(tool)
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Tool error")
        End Try
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Focus()
        Dispatch(Sub(t) t.OnMouseDown(ButtonCode(e.Button), ShiftCode(), e.X, e.Y))
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        m_mouse = e.Location
        Dim tool As ITool = ActiveTool
        If tool IsNot Nothing Then
            Try
                tool.OnMouseMove(ButtonCode(e.Button), ShiftCode(), e.X, e.Y)
            Catch ex As Exception
                ' A failing move is told once the button is let go or clicked again.
            End Try
            If TypeOf tool Is SelectFeaturesTool OrElse TypeOf tool Is SketchTool Then Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        Dispatch(Sub(t) t.OnMouseUp(ButtonCode(e.Button), ShiftCode(), e.X, e.Y))
    End Sub

    Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
        MyBase.OnDoubleClick(e)
        Dispatch(Sub(t) t.OnDblClick())
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        Dispatch(Sub(t) t.OnKeyDown(CInt(e.KeyCode), ShiftCode()))
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        Dispatch(Sub(t) t.OnKeyUp(CInt(e.KeyCode), ShiftCode()))
    End Sub

    ' ---------------------------------------------------------------- drawing

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        m_drawn = Shown()
        Try
            If m_app.MxDocument.IsLayoutView Then
                DrawLayout(e.Graphics)
            Else
                DrawMap(e.Graphics)
            End If
        Catch ex As Exception
            e.Graphics.DrawString("Drawing failed: " & ex.Message, Font, Brushes.Red, 4, 4)
        End Try
    End Sub

    Private Sub DrawMap(ByVal g As Graphics)
        Dim map As IMap = m_app.MxDocument.FocusMap
        Dim t As DisplayTransformation = Transformation(CType(map, IActiveView))
        Dim selected As New HashSet(Of Object)
        Dim selection As MapSelection = TryCast(map.FeatureSelection, MapSelection)
        If selection IsNot Nothing Then
            selection.Reset()
            Dim f As IFeature = selection.Next()
            Do While f IsNot Nothing
                selected.Add(Key(f))
                f = selection.Next()
            Loop
        End If
        Dim layers As List(Of IFeatureLayer) = FeatureLayers(map)
        layers.Reverse()
        Using plain As New Pen(Color.DimGray, 1), marked As New Pen(Color.DeepSkyBlue, 3)
            For Each layer In layers
                ' Only the layer's own Visible flag is checked here. The host also leaves out a
                ' layer whose group layer is turned off, and a layer whose scale range excludes
                ' the current scale.
                If Not layer.Visible Then Continue For
                For Each feature In Features(layer)
                    DrawGeometry(g, t, feature.Shape, If(selected.Contains(Key(feature)), marked, plain))
                Next
            Next
        End Using
        Using pen As New Pen(Color.DarkOrange, 1)
            Dim container As IGraphicsContainer = TryCast(map, IGraphicsContainer)
            container.Reset()
            Dim element As IElement = container.Next()
            Do While element IsNot Nothing
                DrawElement(g, t, element, pen)
                element = container.Next()
            Loop
        End Using
        Using pen As New Pen(Color.Green, 2)
            If m_app.Editor.SketchVertexCount > 0 Then DrawGeometry(g, t, CType(m_app.Editor, ESRI.ArcGIS.Editor.IEditSketch).Geometry, pen)
        End Using
        Dim selectTool As SelectFeaturesTool = TryCast(ActiveTool, SelectFeaturesTool)
        If selectTool IsNot Nothing AndAlso selectTool.Dragging Then
            Using pen As New Pen(Color.Black, 1) With {.DashStyle = Drawing2D.DashStyle.Dash}
                g.DrawRectangle(pen, selectTool.DragRectangle(m_mouse.X, m_mouse.Y))
            End Using
        End If
    End Sub

    ' A feature's identity: its class and object id.
    Private Shared Function Key(ByVal feature As IFeature) As Object
        Return Tuple.Create(CObj(feature.Class), feature.OID)
    End Function

    Private Sub DrawLayout(ByVal g As Graphics)
        g.Clear(Color.Gainsboro)
        Dim layout As IActiveView = CType(m_app.MxDocument.PageLayout, IActiveView)
        Dim t As DisplayTransformation = Transformation(layout)
        Dim page As New EnvelopeClass()
        page.PutCoords(0, 0, PageWidth, PageHeight)
        Dim r As Rectangle = ToRectangle(t, page)
        g.FillRectangle(Brushes.White, r)
        g.DrawRectangle(Pens.Black, r)
        Dim container As IGraphicsContainer = TryCast(layout, IGraphicsContainer)
        container.Reset()
        Dim element As IElement = container.Next()
        Using pen As New Pen(Color.Black, 1)
            Do While element IsNot Nothing
                DrawElement(g, t, element, pen)
                element = container.Next()
            Loop
        End Using
    End Sub

    Private Sub DrawElement(ByVal g As Graphics, ByVal t As DisplayTransformation, ByVal element As IElement, ByVal pen As Pen)
        Dim shape As IGeometry = element.Geometry
        If TypeOf element Is IGroupElement Then
            Dim group As IGroupElement = CType(element, IGroupElement)
            For i As Integer = 0 To group.ElementCount - 1
                DrawElement(g, t, group.Element(i), pen)
            Next
            Exit Sub
        End If
        If shape Is Nothing Then Exit Sub
        If TypeOf element Is ITextElement Then
            Dim p As IPoint = If(TypeOf shape Is IPoint, CType(shape, IPoint), Corner(shape))
            Dim x, y As Integer
            t.FromMapPoint(p, x, y)
            ' The text is drawn in black in this control's font, at the element's point or at the
            ' top-left of its shape's envelope. The element's text symbol (font, size, colour and
            ' angle) is not used, unlike the host, which draws the text with that symbol.
            g.DrawString(CType(element, ITextElement).Text, Font, Brushes.Black, x, y)
            Exit Sub
        End If
        If TypeOf shape Is IPoint Then
            DrawGeometry(g, t, shape, pen)
        Else
            Dim r As Rectangle = ToRectangle(t, shape.Envelope)
            g.DrawRectangle(pen, r)
            Dim label As String = Nothing
            ' In this stub, a map frame is only a box labelled with its map's name, and a surround
            ' or picture element is a labelled box. The host draws the frame's map, the surround
            ' itself (legend, scale bar and the like) and the picture inside them.
            If TypeOf element Is IMapFrame Then label = "Map: " & CType(element, IMapFrame).Map.Name
            If TypeOf element Is IMapSurroundFrame Then label = "Surround"
            If TypeOf element Is IPictureElement Then label = "Picture"
            If label IsNot Nothing Then g.DrawString(label, Font, Brushes.Black, r.X + 2, r.Y + 2)
            If TypeOf shape Is IPolyline Then DrawGeometry(g, t, shape, pen)
        End If
    End Sub

    Private Shared Function Corner(ByVal shape As IGeometry) As IPoint
        Dim e As IEnvelope = shape.Envelope
        Dim p As New PointClass()
        p.PutCoords(e.XMin, e.YMin + e.Height)
        Return p
    End Function

    Private Shared Function ToPoint(ByVal t As DisplayTransformation, ByVal p As IPoint) As PointF
        Dim x, y As Integer
        t.FromMapPoint(p, x, y)
        Return New PointF(x, y)
    End Function

    Private Shared Function ToRectangle(ByVal t As DisplayTransformation, ByVal e As IEnvelope) As Rectangle
        Dim a As New PointClass(), b As New PointClass()
        a.PutCoords(e.XMin, e.YMin)
        b.PutCoords(e.XMin + e.Width, e.YMin + e.Height)
        Dim pa As PointF = ToPoint(t, a), pb As PointF = ToPoint(t, b)
        Return Rectangle.FromLTRB(CInt(Math.Min(pa.X, pb.X)), CInt(Math.Min(pa.Y, pb.Y)), CInt(Math.Max(pa.X, pb.X)), CInt(Math.Max(pa.Y, pb.Y)))
    End Function

    ''' <summary>Points as dots, lines and rings as outlines.</summary>
    Private Shared Sub DrawGeometry(ByVal g As Graphics, ByVal t As DisplayTransformation, ByVal shape As IGeometry, ByVal pen As Pen)
        If shape Is Nothing Then Exit Sub
        If TypeOf shape Is IPoint Then
            Dim p As IPoint = CType(shape, IPoint)
            If Double.IsNaN(p.X) Then Exit Sub
            Dim q As PointF = ToPoint(t, p)
            g.FillEllipse(New SolidBrush(pen.Color), q.X - 3, q.Y - 3, 6, 6)
        ElseIf TypeOf shape Is IEnvelope Then
            g.DrawRectangle(pen, ToRectangle(t, CType(shape, IEnvelope)))
        ElseIf TypeOf shape Is IGeometryCollection AndAlso Not TypeOf shape Is IPointCollection Then
            Dim parts As IGeometryCollection = CType(shape, IGeometryCollection)
            For i As Integer = 0 To parts.GeometryCount - 1
                DrawGeometry(g, t, parts.Geometry(i), pen)
            Next
        ElseIf TypeOf shape Is IGeometryCollection AndAlso TypeOf shape Is IPolycurve Then
            Dim parts As IGeometryCollection = CType(shape, IGeometryCollection)
            For i As Integer = 0 To parts.GeometryCount - 1
                DrawGeometry(g, t, parts.Geometry(i), pen)
            Next
            ' A sketch without complete parts yet is drawn from its points.
            If parts.GeometryCount = 0 Then DrawPoints(g, t, CType(shape, IPointCollection), pen, TypeOf shape Is IPolygon)
        ElseIf TypeOf shape Is IPointCollection Then
            DrawPoints(g, t, CType(shape, IPointCollection), pen, TypeOf shape Is IRing)
        End If
    End Sub

    Private Shared Sub DrawPoints(ByVal g As Graphics, ByVal t As DisplayTransformation, ByVal points As IPointCollection, ByVal pen As Pen, ByVal closed As Boolean)
        Dim pts As New List(Of PointF)
        For i As Integer = 0 To points.PointCount - 1
            pts.Add(ToPoint(t, points.Point(i)))
        Next
        If pts.Count = 0 Then Exit Sub
        If TypeOf points Is IPolyline OrElse TypeOf points Is IPolygon OrElse TypeOf points Is IPath OrElse TypeOf points Is IRing Then
            If pts.Count = 1 Then
                g.FillEllipse(New SolidBrush(pen.Color), pts(0).X - 2, pts(0).Y - 2, 4, 4)
            ElseIf closed AndAlso pts.Count > 2 Then
                g.DrawPolygon(pen, pts.ToArray())
            Else
                g.DrawLines(pen, pts.ToArray())
            End If
        Else
            For Each q In pts
                g.FillEllipse(New SolidBrush(pen.Color), q.X - 3, q.Y - 3, 6, 6)
            Next
        End If
    End Sub

End Class
