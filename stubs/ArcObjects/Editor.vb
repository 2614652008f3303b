' Stand-in for the host's object library: ESRI.ArcGIS.Editor, the editor, its tasks, sketch and
' events, as the add-in calls them.
Imports System.Data
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Editor

    Public Delegate Sub IEditEvents_OnStartEditingEventHandler()
    Public Delegate Sub IEditEvents_OnStopEditingEventHandler(ByVal save As Boolean)
    Public Delegate Sub IEditEvents_OnCurrentLayerChangedEventHandler()
    Public Delegate Sub IEditEvents_OnCurrentTaskChangedEventHandler()
    Public Delegate Sub IEditEvents_OnSelectionChangedEventHandler()
    Public Delegate Sub IEditEvents_OnSketchFinishedEventHandler()
    Public Delegate Sub IEditEvents_OnSketchModifiedEventHandler()
    Public Delegate Sub IEditEvents_OnCreateFeatureEventHandler(ByVal obj As IObject)
    Public Delegate Sub IEditEvents_OnChangeFeatureEventHandler(ByVal obj As IObject)
    Public Delegate Sub IEditEvents_OnDeleteFeatureEventHandler(ByVal obj As IObject)

    Public Interface IEditEvents_Event
        Event OnStartEditing As IEditEvents_OnStartEditingEventHandler
        Event OnStopEditing As IEditEvents_OnStopEditingEventHandler
        Event OnCurrentLayerChanged As IEditEvents_OnCurrentLayerChangedEventHandler
        Event OnCurrentTaskChanged As IEditEvents_OnCurrentTaskChangedEventHandler
        Event OnSelectionChanged As IEditEvents_OnSelectionChangedEventHandler
        Event OnSketchFinished As IEditEvents_OnSketchFinishedEventHandler
        Event OnSketchModified As IEditEvents_OnSketchModifiedEventHandler
        Event OnCreateFeature As IEditEvents_OnCreateFeatureEventHandler
        Event OnChangeFeature As IEditEvents_OnChangeFeatureEventHandler
        Event OnDeleteFeature As IEditEvents_OnDeleteFeatureEventHandler
    End Interface

    Public Interface IEditTask
        Sub Activate(ByVal Editor As IEditor, ByVal oldTask As IEditTask)
        Sub Deactivate()
        ReadOnly Property Name() As String
        Sub OnDeleteSketch()
        Sub OnFinishSketch()
    End Interface

    Public Interface IEditTaskName
        ReadOnly Property UniqueName() As String
    End Interface

    ''' <summary>The editor as the add-in declares it WithEvents: IEditor with its events.</summary>
    Public Interface Editor
        Inherits IEditor, IEditEvents_Event
    End Interface

    Public Enum esriEditState
        esriStateNotEditing = 0
        esriStateEditing = 1
        esriStateEditingUnfocused = 2
    End Enum

    ''' <summary>The editor; the editor object itself is made by the host stand-in program.</summary>
    Public Interface IEditor
        ReadOnly Property Parent() As IApplication
        ReadOnly Property Display() As IScreenDisplay
        ReadOnly Property Map() As IMap
        ReadOnly Property EditState() As esriEditState
        ReadOnly Property EditSelection() As IEnumFeature
        ReadOnly Property SelectionCount() As Integer
        Sub StartEditing(ByVal workspace As IWorkspace)
        Sub StopEditing(ByVal saveChanges As Boolean)
        Function HasEdits() As Boolean
        Sub StartOperation()
        Sub StopOperation(ByVal menuText As String)
        Sub AbortOperation()
        Property CurrentTask() As IEditTask
        ReadOnly Property TaskCount() As Integer
        ReadOnly Property Task(ByVal index As Integer) As IEditTask
        Function FindExtension(ByVal extensionID As UID) As IExtension
    End Interface

    Public Interface IEditSketch
        Property Geometry() As IGeometry
        Property GeometryType() As esriGeometryType
    End Interface

    Public Interface IEditLayers
        ReadOnly Property CurrentLayer() As IFeatureLayer
        Sub SetCurrentLayer(ByVal layer As IFeatureLayer, ByVal subtype As Integer)
    End Interface

    Public Interface ISnapAgent
    End Interface

    Public Interface IFeatureSnapAgent
        Inherits ISnapAgent
        Property FeatureClass() As IFeatureClass
        Property HitType() As esriGeometryHitPartType
    End Interface

    Public Interface ISnapEnvironment
        Sub AddSnapAgent(ByVal snapAgent As ISnapAgent)
        Sub ClearSnapAgents()
    End Interface

    Public Interface ISnappingWindow
        Sub RefreshContents()
    End Interface

    ''' <summary>Snaps to the features of one feature class, at the parts its hit type names.</summary>
    Public Class FeatureSnap
        Implements IFeatureSnapAgent

        Public Property FeatureClass() As IFeatureClass Implements IFeatureSnapAgent.FeatureClass
        Public Property HitType() As esriGeometryHitPartType Implements IFeatureSnapAgent.HitType
    End Class

    Public Class FeatureSnapClass
        Inherits FeatureSnap
    End Class

    ''' <summary>
    ''' The editor, made by the host stand-in program with its application. An edit session runs on
    ''' the workspace's IWorkspaceEdit; the sketch is a geometry of the sketch type that the host's
    ''' sketch tool adds vertices to; each event is raised when what it names happens.
    ''' </summary>
    Public Class EditorClass
        Implements Editor, IEditSketch, IEditLayers, ISnapEnvironment, IExtension

        Private ReadOnly m_app As IApplication
        Private m_workspace As IWorkspace
        Private m_hasEdits As Boolean
        Private m_task As IEditTask
        Private ReadOnly m_tasks As New List(Of IEditTask)
        Private m_sketch As IGeometry
        Private m_sketchVertices As Integer
        Private m_sketchType As esriGeometryType = esriGeometryType.esriGeometryPolyline
        Private m_currentLayer As IFeatureLayer
        Private m_currentSubtype As Integer
        Private ReadOnly m_snapAgents As New List(Of ISnapAgent)

        Public Event OnStartEditing As IEditEvents_OnStartEditingEventHandler Implements IEditEvents_Event.OnStartEditing
        Public Event OnStopEditing As IEditEvents_OnStopEditingEventHandler Implements IEditEvents_Event.OnStopEditing
        Public Event OnCurrentLayerChanged As IEditEvents_OnCurrentLayerChangedEventHandler Implements IEditEvents_Event.OnCurrentLayerChanged
        Public Event OnCurrentTaskChanged As IEditEvents_OnCurrentTaskChangedEventHandler Implements IEditEvents_Event.OnCurrentTaskChanged
        Public Event OnSelectionChanged As IEditEvents_OnSelectionChangedEventHandler Implements IEditEvents_Event.OnSelectionChanged
        Public Event OnSketchFinished As IEditEvents_OnSketchFinishedEventHandler Implements IEditEvents_Event.OnSketchFinished
        Public Event OnSketchModified As IEditEvents_OnSketchModifiedEventHandler Implements IEditEvents_Event.OnSketchModified
        Public Event OnCreateFeature As IEditEvents_OnCreateFeatureEventHandler Implements IEditEvents_Event.OnCreateFeature
        Public Event OnChangeFeature As IEditEvents_OnChangeFeatureEventHandler Implements IEditEvents_Event.OnChangeFeature
        Public Event OnDeleteFeature As IEditEvents_OnDeleteFeatureEventHandler Implements IEditEvents_Event.OnDeleteFeature

        Public Sub New(ByVal application As IApplication)
            m_app = application
            ' Only this one task is ever put in the list, so TaskCount is 1 and Task accepts only
            ' index 0 here, whereas the host's editor lists every edit task it has loaded.
            m_tasks.Add(New CreateNewFeatureTask())
            SyncLock s_editors
                s_editors.Add(New WeakReference(Me))
            End SyncLock
        End Sub

        Public ReadOnly Property Parent() As IApplication Implements IEditor.Parent
            Get
                Return m_app
            End Get
        End Property

        Public ReadOnly Property Display() As IScreenDisplay Implements IEditor.Display
            Get
                Return CType(m_app, ESRI.ArcGIS.ArcMapUI.IMxApplication).Display
            End Get
        End Property

        Public ReadOnly Property Map() As IMap Implements IEditor.Map
            Get
                Return CType(m_app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap
            End Get
        End Property

        ''' <summary>The workspace of the edit session, Nothing when not editing.</summary>
        Public ReadOnly Property EditWorkspace() As IWorkspace
            Get
                Return m_workspace
            End Get
        End Property

        Public ReadOnly Property EditState() As esriEditState Implements IEditor.EditState
            Get
                ' esriStateEditingUnfocused never comes out here, since any running session counts
                ' as focused, whereas the host reports the unfocused state while a session runs
                ' but the focus map is not the map being edited.
                If m_workspace Is Nothing Then Return esriEditState.esriStateNotEditing
                Return esriEditState.esriStateEditing
            End Get
        End Property

        Public Sub StartEditing(ByVal workspace As IWorkspace) Implements IEditor.StartEditing
            If workspace Is Nothing Then Throw New ArgumentNullException(NameOf(workspace))
            If m_workspace IsNot Nothing Then Throw New System.Runtime.InteropServices.COMException("An edit session is already running.")
            WorkspaceEdit(workspace).StartEditing(True)
            m_workspace = workspace
            m_hasEdits = False
            RaiseEvent OnStartEditing()
        End Sub

        Public Sub StopEditing(ByVal saveChanges As Boolean) Implements IEditor.StopEditing
            If m_workspace Is Nothing Then Exit Sub
            WorkspaceEdit(m_workspace).StopEditing(saveChanges)
            m_workspace = Nothing
            m_hasEdits = False
            ClearSketch()
            RaiseEvent OnStopEditing(saveChanges)
        End Sub

        ''' <summary>Saves the session's edits and goes on editing, as the host's Save Edits does.</summary>
        Public Sub SaveEdits()
            If m_workspace Is Nothing Then Exit Sub
            Dim ws As IWorkspaceEdit = WorkspaceEdit(m_workspace)
            ws.StopEditing(True)
            ws.StartEditing(True)
            m_hasEdits = False
        End Sub

        Private Shared Function WorkspaceEdit(ByVal workspace As IWorkspace) As IWorkspaceEdit
            Return CType(workspace, IWorkspaceEdit)
        End Function

        ' ---------------------------------------------------------------- feature events

        Private Sub RaiseRowEvent(ByVal row As IObject, ByVal created As Boolean, ByVal deleted As Boolean)
            If deleted Then
                RaiseEvent OnDeleteFeature(row)
            ElseIf created Then
                RaiseEvent OnCreateFeature(row)
            Else
                RaiseEvent OnChangeFeature(row)
            End If
        End Sub

        Private Shared ReadOnly s_editors As New List(Of WeakReference)
        <ThreadStatic()> Private Shared s_raising As List(Of DataRow)

        ''' <summary>
        ''' Called by the geodatabase stand-in when a row is stored (after it is written) or is about
        ''' to be deleted: each editor whose session edits that row's workspace raises
        ''' OnCreateFeature, OnChangeFeature or OnDeleteFeature. A handler that stores the same row
        ''' again raises nothing more.
        ''' </summary>
        Friend Shared Sub RowEdited(ByVal row As Row, ByVal workspace As IWorkspace, ByVal created As Boolean, ByVal deleted As Boolean)
            If s_raising Is Nothing Then s_raising = New List(Of DataRow)
            If s_raising.Contains(row.DataRow) Then Exit Sub
            Dim editors As New List(Of EditorClass)
            SyncLock s_editors
                s_editors.RemoveAll(Function(w) Not w.IsAlive)
                For Each w In s_editors
                    Dim ed As EditorClass = TryCast(w.Target, EditorClass)
                    If ed IsNot Nothing AndAlso ed.m_workspace IsNot Nothing AndAlso ed.m_workspace Is workspace Then editors.Add(ed)
                Next
            End SyncLock
            If editors.Count = 0 Then Exit Sub
            s_raising.Add(row.DataRow)
            Try
                For Each ed In editors
                    ed.RaiseRowEvent(row, created, deleted)
                Next
            Finally
                s_raising.Remove(row.DataRow)
            End Try
        End Sub

        Public Function HasEdits() As Boolean Implements IEditor.HasEdits
            Return m_workspace IsNot Nothing AndAlso m_hasEdits
        End Function

        Public Sub StartOperation() Implements IEditor.StartOperation
            If m_workspace Is Nothing Then Throw New System.Runtime.InteropServices.COMException("Not editing.")
            WorkspaceEdit(m_workspace).StartEditOperation()
        End Sub

        Public Sub StopOperation(ByVal menuText As String) Implements IEditor.StopOperation
            If m_workspace Is Nothing Then Throw New System.Runtime.InteropServices.COMException("Not editing.")
            WorkspaceEdit(m_workspace).StopEditOperation()
            m_hasEdits = True
        End Sub

        Public Sub AbortOperation() Implements IEditor.AbortOperation
            If m_workspace Is Nothing Then Throw New System.Runtime.InteropServices.COMException("Not editing.")
            ' The geodatabase stand-in's workspace undoes the operation's changes.
            Dim ws As Workspace = TryCast(m_workspace, Workspace)
            If ws IsNot Nothing Then ws.AbortEditOperation()
        End Sub

        ''' <summary>
        ''' Deactivates the old task, then activates the new one with the old one; a task that sets
        ''' the current task back while it activates wins.
        ''' </summary>
        Public Property CurrentTask() As IEditTask Implements IEditor.CurrentTask
            Get
                Return m_task
            End Get
            Set(ByVal value As IEditTask)
                Dim old As IEditTask = m_task
                If old Is value Then Exit Property
                If old IsNot Nothing Then old.Deactivate()
                m_task = value
                ClearSketch()
                If value IsNot Nothing Then value.Activate(Me, old)
                RaiseEvent OnCurrentTaskChanged()
            End Set
        End Property

        Public ReadOnly Property TaskCount() As Integer Implements IEditor.TaskCount
            Get
                Return m_tasks.Count
            End Get
        End Property

        Public ReadOnly Property Task(ByVal index As Integer) As IEditTask Implements IEditor.Task
            Get
                Return m_tasks(index)
            End Get
        End Property

        ''' <summary>The selected features of the layers in the edit workspace.</summary>
        Public ReadOnly Property EditSelection() As IEnumFeature Implements IEditor.EditSelection
            Get
                Return New EnumFeature(EditSelectionList())
            End Get
        End Property

        Public ReadOnly Property SelectionCount() As Integer Implements IEditor.SelectionCount
            Get
                Return EditSelectionList().Count
            End Get
        End Property

        ' The selected features of the focus map's layers whose class is in the edit workspace.
        Private Function EditSelectionList() As List(Of IFeature)
            Dim result As New List(Of IFeature)
            Dim m As MapClass = TryCast(Map, MapClass)
            If m_workspace Is Nothing OrElse m Is Nothing Then Return result
            For Each fl As FeatureLayer In m.AllFeatureLayers()
                Dim ds As IDataset = TryCast(fl.FeatureClass, IDataset)
                If ds IsNot Nothing AndAlso ds.Workspace Is m_workspace Then result.AddRange(fl.SelectedFeatures)
            Next
            Return result
        End Function

        ''' <summary>Raised by the host's Select Features when the selection changes.</summary>
        Public Sub SelectionChanged()
            RaiseEvent OnSelectionChanged()
        End Sub

        ''' <summary>The editor's own extensions (the snapping window ...) are not part of the stand-in.</summary>
        Public Function FindExtension(ByVal extensionID As UID) As IExtension Implements IEditor.FindExtension
            Return Nothing
        End Function

        ' ---------------------------------------------------------------- sketch

        Public Property Geometry() As IGeometry Implements IEditSketch.Geometry
            Get
                If m_sketch Is Nothing Then m_sketch = NewSketch(m_sketchType)
                Return m_sketch
            End Get
            Set(ByVal value As IGeometry)
                m_sketch = value
                m_sketchVertices = If(value Is Nothing, 0, 1)
                RaiseEvent OnSketchModified()
            End Set
        End Property

        Public Property GeometryType() As esriGeometryType Implements IEditSketch.GeometryType
            Get
                Return m_sketchType
            End Get
            Set(ByVal value As esriGeometryType)
                m_sketchType = value
                ClearSketch()
            End Set
        End Property

        Private Shared Function NewSketch(ByVal geometryType As esriGeometryType) As IGeometry
            Select Case geometryType
                Case esriGeometryType.esriGeometryPoint : Return New PointClass()
                Case esriGeometryType.esriGeometryMultipoint : Return New MultipointClass()
                Case esriGeometryType.esriGeometryPolygon : Return New PolygonClass()
                Case Else : Return New PolylineClass()
            End Select
        End Function

        ''' <summary>Empties the sketch, keeping its type.</summary>
        Public Sub ClearSketch()
            m_sketch = Nothing
            m_sketchVertices = 0
        End Sub

        ''' <summary>
        ''' The host's sketch tool: adds a vertex (map units) to the sketch; a point sketch takes the
        ''' point and is finished at once. Returns True when the sketch was finished.
        ''' </summary>
        Public Function AddSketchVertex(ByVal point As IPoint) As Boolean
            Dim sr As ISpatialReference = point.SpatialReference
            Dim c As New NetTopologySuite.Geometries.Coordinate(point.X, point.Y)
            Select Case m_sketchType
                Case esriGeometryType.esriGeometryPoint
                    m_sketch = New PointClass(point.X, point.Y, sr)
                    m_sketchVertices = 1
                    RaiseEvent OnSketchModified()
                    FinishSketch()
                    Return True
                Case esriGeometryType.esriGeometryMultipoint
                    CType(Geometry, MultipointClass).Coords.Add(c)
                Case Else
                    Dim seq As PointSequenceBase = CType(Geometry, PointSequenceBase)
                    If seq.Parts.Count = 0 Then seq.Parts.Add(New List(Of NetTopologySuite.Geometries.Coordinate))
                    seq.Parts(seq.Parts.Count - 1).Add(c)
            End Select
            If m_sketch.SpatialReference Is Nothing Then m_sketch.SpatialReference = sr
            m_sketchVertices += 1
            RaiseEvent OnSketchModified()
            Return False
        End Function

        ''' <summary>The number of vertices the sketch tool has added to the sketch.</summary>
        Public ReadOnly Property SketchVertexCount() As Integer
            Get
                Return m_sketchVertices
            End Get
        End Property

        ''' <summary>
        ''' Finishes the sketch (a polygon's rings turned clockwise, as outer rings), raises
        ''' OnSketchFinished and calls the current task's OnFinishSketch; the sketch is then empty.
        ''' </summary>
        Public Sub FinishSketch()
            If m_sketch Is Nothing OrElse m_sketchVertices = 0 Then Exit Sub
            Dim poly As PolygonClass = TryCast(m_sketch, PolygonClass)
            If poly IsNot Nothing Then
                For Each ring In poly.Parts
                    If ring.Count >= 3 Then
                        Dim closed = ring.Concat({ring(0)}).ToArray()
                        If NetTopologySuite.Algorithm.Orientation.IsCCW(closed) Then ring.Reverse()
                    End If
                Next
            End If
            RaiseEvent OnSketchFinished()
            If m_task IsNot Nothing Then m_task.OnFinishSketch()
            ClearSketch()
        End Sub

        ' ---------------------------------------------------------------- edit layers

        Public ReadOnly Property CurrentLayer() As IFeatureLayer Implements IEditLayers.CurrentLayer
            Get
                Return m_currentLayer
            End Get
        End Property

        Public ReadOnly Property CurrentSubtype() As Integer
            Get
                Return m_currentSubtype
            End Get
        End Property

        Public Sub SetCurrentLayer(ByVal layer As IFeatureLayer, ByVal subtype As Integer) Implements IEditLayers.SetCurrentLayer
            Dim changed As Boolean = layer IsNot m_currentLayer
            m_currentLayer = layer
            m_currentSubtype = subtype
            If changed Then RaiseEvent OnCurrentLayerChanged()
        End Sub

        ' ---------------------------------------------------------------- snapping

        Public Sub AddSnapAgent(ByVal snapAgent As ISnapAgent) Implements ISnapEnvironment.AddSnapAgent
            ' Agents are only kept in order here: AddSketchVertex uses each point as given, so
            ' nothing snaps, whereas the host's snap environment moves sketch points onto the
            ' features its agents name.
            m_snapAgents.Add(snapAgent)
        End Sub

        Public Sub ClearSnapAgents() Implements ISnapEnvironment.ClearSnapAgents
            m_snapAgents.Clear()
        End Sub

        ''' <summary>The snap agents in order, as the host's snapping window lists them.</summary>
        Public ReadOnly Property SnapAgents() As IList(Of ISnapAgent)
            Get
                Return m_snapAgents.AsReadOnly()
            End Get
        End Property

    End Class

    ''' <summary>The host's own "Create New Feature" task: the finished sketch becomes a feature of the current layer.</summary>
    Public Class CreateNewFeatureTask
        Implements IEditTask

        Private m_editor As IEditor

        Public Sub Activate(ByVal Editor As IEditor, ByVal oldTask As IEditTask) Implements IEditTask.Activate
            m_editor = Editor
        End Sub

        Public Sub Deactivate() Implements IEditTask.Deactivate
        End Sub

        Public ReadOnly Property Name() As String Implements IEditTask.Name
            Get
                Return "Create New Feature"
            End Get
        End Property

        Public Sub OnDeleteSketch() Implements IEditTask.OnDeleteSketch
        End Sub

        ''' <summary>
        ''' Empty here, so finishing a sketch with this task stores nothing, whereas the host's task
        ''' creates a new feature of the current layer from the sketch.
        ''' </summary>
        Public Sub OnFinishSketch() Implements IEditTask.OnFinishSketch
        End Sub
    End Class

    ''' <summary>Snaps to the sketch's anchor point.</summary>
    <System.Runtime.InteropServices.ProgId("esriEditor.AnchorSnap")>
    Public Class AnchorSnap
        Implements ISnapAgent
    End Class

End Namespace
