' Stand-in for the host's object library: ESRI.ArcGIS.Editor, the editor, its tasks, sketch and
' events, as the add-in calls them.
Imports ESRI.ArcGIS.Geodatabase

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

End Namespace
