' Stand-in for the host program: the command items on its toolbars (the add-in's commands and
' tools, and the host's own: the editor's sketch tool, Select Features, Save), the command bars
' that find them by id, and the toolbars the manifest declares.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

''' <summary>A command or tool on the host's toolbars, known by its id.</summary>
Public Class CommandItem
    Implements ICommandItem

    Private ReadOnly m_app As MxApplication
    Private ReadOnly m_id As UID

    Public Sub New(ByVal application As MxApplication, ByVal id As String, ByVal command As ICommand)
        m_app = application
        m_id = New UID()
        m_id.Value = id
        Me.Command = command
    End Sub

    ''' <summary>The command object itself (an ICommand, and an ITool for a tool).</summary>
    Public ReadOnly Property Command() As ICommand

    Public ReadOnly Property Tool() As ITool
        Get
            Return TryCast(Command, ITool)
        End Get
    End Property

    Public ReadOnly Property ID() As UID Implements ICommandItem.ID
        Get
            Return m_id
        End Get
    End Property

    Public Property FaceID() As Object Implements ICommandItem.FaceID

    Public ReadOnly Property Caption() As String
        Get
            Dim text As String = Command.Caption
            If String.IsNullOrEmpty(text) Then text = Command.Name
            If String.IsNullOrEmpty(text) Then text = CStr(m_id.Value)
            Return text
        End Get
    End Property

    ''' <summary>A tool becomes the current tool; then its OnClick runs, as a command's does.</summary>
    Public Sub Execute() Implements ICommandItem.Execute
        If Not Command.Enabled Then Exit Sub
        If Tool IsNot Nothing Then m_app.CurrentTool = Me
        Command.OnClick()
    End Sub

End Class

''' <summary>The command bars of the document: every command item, found by its id.</summary>
Public Class CommandBars
    Implements ICommandBars

    Private ReadOnly m_items As New List(Of CommandItem)

    Public ReadOnly Property Items() As List(Of CommandItem)
        Get
            Return m_items
        End Get
    End Property

    Public Sub Add(ByVal item As CommandItem)
        m_items.Add(item)
    End Sub

    ''' <summary>The identifier is a UID or an id text; Nothing when no item has that id.</summary>
    Public Function Find(ByVal identifier As Object, Optional ByVal noRecurse As Boolean = False, Optional ByVal noCreate As Boolean = False) As ICommandItem Implements ICommandBars.Find
        Dim id As String
        If TypeOf identifier Is IUID Then
            id = CStr(CType(identifier, IUID).Value)
        Else
            id = CStr(identifier)
        End If
        For Each item In m_items
            If String.Equals(CStr(item.ID.Value), id, StringComparison.OrdinalIgnoreCase) Then Return item
        Next
        Return Nothing
    End Function

End Class

''' <summary>A toolbar the manifest declares: its caption and items in order.</summary>
Public Class Toolbar
    Public Property ID() As String
    Public Property Caption() As String
    Public ReadOnly Property Items() As New List(Of CommandItem)
End Class

''' <summary>
''' The host's own commands and tools, as plain ICommand/ITool objects: Select Features, the
''' editor's sketch tool, File Save.
''' </summary>
Public MustInherit Class HostCommand
    Implements ICommand

    Protected ReadOnly m_app As MxApplication

    Protected Sub New(ByVal application As MxApplication)
        m_app = application
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate
    End Sub

    Public Overridable Sub OnClick() Implements ICommand.OnClick
    End Sub

    Public Overridable ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get
            Return False
        End Get
    End Property

    Public MustOverride ReadOnly Property Caption() As String Implements ICommand.Caption

    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Return "Host"
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ICommand.Message
        Get
            Return Caption
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ICommand.Name
        Get
            Return Caption
        End Get
    End Property

    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
            Return Caption
        End Get
    End Property

End Class

''' <summary>A host command that is a tool: it becomes the current tool and gets the view's mouse and keys.</summary>
Public MustInherit Class HostTool
    Inherits HostCommand
    Implements ITool

    Protected Sub New(ByVal application As MxApplication)
        MyBase.New(application)
    End Sub

    Public ReadOnly Property Cursor() As Integer Implements ITool.Cursor
        Get
            Return 0
        End Get
    End Property

    Public Overridable Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ITool.OnMouseDown
    End Sub

    Public Overridable Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ITool.OnMouseMove
    End Sub

    Public Overridable Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ITool.OnMouseUp
    End Sub

    Public Overridable Sub OnDblClick() Implements ITool.OnDblClick
    End Sub

    Public Overridable Sub OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ITool.OnKeyDown
    End Sub

    Public Sub OnKeyUp(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ITool.OnKeyUp
    End Sub

    Public Function OnContextMenu(ByVal X As Integer, ByVal Y As Integer) As Boolean Implements ITool.OnContextMenu
        Return False
    End Function

    Public Sub Refresh(ByVal hDC As Integer) Implements ITool.Refresh
    End Sub

    Public Overridable Function Deactivate() As Boolean Implements ITool.Deactivate
        Return True
    End Function

End Class

''' <summary>File Save ("{119591DB-0255-11D2-8D20-080009EE4E51}:3"): the document is no longer dirty.</summary>
Public Class SaveDocumentCommand
    Inherits HostCommand

    Public Const ID As String = "{119591DB-0255-11D2-8D20-080009EE4E51}:3"

    Public Sub New(ByVal application As MxApplication)
        MyBase.New(application)
    End Sub

    Public Overrides ReadOnly Property Caption() As String
        Get
            Return "Save"
        End Get
    End Property

    Public Overrides Sub OnClick()
        m_app.MxDocument.Dirty = False
    End Sub

End Class

''' <summary>
''' The editor's sketch tool: a left click adds a vertex (map units) to the edit sketch, a
''' double-click finishes it; enabled in an edit session.
''' </summary>
Public Class SketchTool
    Inherits HostTool

    Public Const ID As String = "{B479F48A-199D-11D1-9646-0000F8037368}"

    Private m_last As ESRI.ArcGIS.Geometry.IPoint

    Public Sub New(ByVal application As MxApplication)
        MyBase.New(application)
    End Sub

    Public Overrides ReadOnly Property Caption() As String
        Get
            Return "Sketch"
        End Get
    End Property

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Return m_app.Editor.EditState = ESRI.ArcGIS.Editor.esriEditState.esriStateEditing
        End Get
    End Property

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        If Button <> 1 OrElse Not Enabled Then Exit Sub
        Dim p As ESRI.ArcGIS.Geometry.IPoint = m_app.ToMapPoint(X, Y)
        ' The second press of a double-click lands on the vertex just added.
        If m_last IsNot Nothing AndAlso m_app.Editor.SketchVertexCount > 0 AndAlso m_last.X = p.X AndAlso m_last.Y = p.Y Then Exit Sub
        m_last = p
        m_app.Editor.AddSketchVertex(p)
        m_app.RefreshWindow()
    End Sub

    Public Overrides Sub OnDblClick()
        m_last = Nothing
        m_app.Editor.FinishSketch()
        m_app.RefreshWindow()
    End Sub

    Public Overrides Sub OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer)
        ' F2 finishes the sketch, Escape deletes it.
        If keyCode = Keys.F2 Then OnDblClick()
        If keyCode = Keys.Escape Then
            m_last = Nothing
            m_app.Editor.ClearSketch()
            If m_app.Editor.CurrentTask IsNot Nothing Then m_app.Editor.CurrentTask.OnDeleteSketch()
            m_app.RefreshWindow()
        End If
    End Sub

End Class

''' <summary>
''' Select Features: a click or a drag over the data view selects the features of the visible,
''' selectable layers under it (Shift adds to the selection), into each layer's selection, the
''' map's feature selection and, while editing, the editor's edit selection.
''' </summary>
Public Class SelectFeaturesTool
    Inherits HostTool

    Public Const ID As String = "Host_SelectFeatures"

    Private m_start As System.Drawing.Point
    Private m_dragging As Boolean

    Public Sub New(ByVal application As MxApplication)
        MyBase.New(application)
    End Sub

    Public Overrides ReadOnly Property Caption() As String
        Get
            Return "Select Features"
        End Get
    End Property

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Return Not m_app.MxDocument.IsLayoutView
        End Get
    End Property

    ''' <summary>The rectangle being dragged, in view pixels, while the button is down.</summary>
    Public ReadOnly Property DragRectangle(ByVal x As Integer, ByVal y As Integer) As Rectangle
        Get
            Return Rectangle.FromLTRB(Math.Min(m_start.X, x), Math.Min(m_start.Y, y), Math.Max(m_start.X, x), Math.Max(m_start.Y, y))
        End Get
    End Property

    Public ReadOnly Property Dragging() As Boolean
        Get
            Return m_dragging
        End Get
    End Property

    Public ReadOnly Property DragStart() As System.Drawing.Point
        Get
            Return m_start
        End Get
    End Property

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        If Button <> 1 Then Exit Sub
        m_start = New System.Drawing.Point(X, Y)
        m_dragging = True
    End Sub

    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        If Not m_dragging Then Exit Sub
        m_dragging = False
        Dim r As Rectangle = DragRectangle(X, Y)
        If r.Width < 3 AndAlso r.Height < 3 Then r.Inflate(3, 3)
        SelectIn(r, (Shift And 1) = 1)
    End Sub

    ''' <summary>Selects the features under the rectangle of view pixels.</summary>
    Public Sub SelectIn(ByVal r As Rectangle, ByVal addToSelection As Boolean)
        Dim a As ESRI.ArcGIS.Geometry.IPoint = m_app.ToMapPoint(r.Left, r.Bottom)
        Dim b As ESRI.ArcGIS.Geometry.IPoint = m_app.ToMapPoint(r.Right, r.Top)
        Dim box As New ESRI.ArcGIS.Geometry.EnvelopeClass()
        box.PutCoords(a.X, a.Y, b.X, b.Y)
        box.SpatialReference = a.SpatialReference
        Dim map As ESRI.ArcGIS.Carto.IMap = m_app.MxDocument.FocusMap
        For Each layer As ESRI.ArcGIS.Carto.IFeatureLayer In MapView.FeatureLayers(map)
            Dim selection As ESRI.ArcGIS.Carto.IFeatureSelection = TryCast(layer, ESRI.ArcGIS.Carto.IFeatureSelection)
            If selection Is Nothing Then Continue For
            If Not addToSelection Then selection.Clear()
            If layer.Visible AndAlso layer.Selectable AndAlso layer.FeatureClass IsNot Nothing Then
                Dim filter As New ESRI.ArcGIS.Geodatabase.SpatialFilterClass()
                filter.Geometry = box
                filter.GeometryField = layer.FeatureClass.ShapeFieldName
                Dim cursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor = layer.FeatureClass.Search(filter, False)
                Dim feature As ESRI.ArcGIS.Geodatabase.IFeature = cursor.NextFeature()
                Do While feature IsNot Nothing
                    selection.Add(feature)
                    feature = cursor.NextFeature()
                Loop
            End If
            selection.SelectionChanged()
        Next
        Dim events As ESRI.ArcGIS.Carto.ISelectionEvents = TryCast(map, ESRI.ArcGIS.Carto.ISelectionEvents)
        If events IsNot Nothing Then events.SelectionChanged()
        If m_app.Editor.EditState = ESRI.ArcGIS.Editor.esriEditState.esriStateEditing Then m_app.Editor.SelectionChanged()
        m_app.RefreshWindow()
    End Sub

End Class

''' <summary>Full Extent: the data view shows all features of the visible layers.</summary>
Public Class FullExtentCommand
    Inherits HostCommand

    Public Const ID As String = "Host_FullExtent"

    Public Sub New(ByVal application As MxApplication)
        MyBase.New(application)
    End Sub

    Public Overrides ReadOnly Property Caption() As String
        Get
            Return "Full Extent"
        End Get
    End Property

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Return Not m_app.MxDocument.IsLayoutView
        End Get
    End Property

    Public Overrides Sub OnClick()
        MapView.ZoomToFullExtent(m_app.MxDocument.FocusMap)
        m_app.RefreshWindow()
    End Sub

End Class
