' Stand-in for the host's object library: ESRI.ArcGIS.Editor, the editor, its tasks, sketch and
' events, as the add-in calls them.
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

    ''' <summary>Snaps to the sketch's anchor point.</summary>
    <System.Runtime.InteropServices.ProgId("esriEditor.AnchorSnap")>
    Public Class AnchorSnap
        Implements ISnapAgent
    End Class

End Namespace
