' Stand-in for the host's object library: ESRI.ArcGIS.Carto (the map as an active view with its
' events, layers, feature selection, renderers, label engine properties, elements, graphics
' containers, the page layout with its map frames and surrounds, standalone tables, the table
' histogram and the annotation layer factory), as the add-in calls it. The map, layers, page
' layout, elements and renderers are plain objects that keep what is set on them; drawing
' itself is not rebuilt.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Display

Namespace ESRI.ArcGIS.Carto

    Public Enum esriViewDrawPhase
        esriViewNone = 0
        esriViewBackground = 1
        esriViewGeography = 2
        esriViewGeoSelection = 4
        esriViewGraphics = 8
        esriViewGraphicSelection = 16
        esriViewForeground = 32
    End Enum

    Public Enum esriTextHorizontalAlignment
        esriTHALeft = 0
        esriTHACenter = 1
        esriTHARight = 2
    End Enum

    Public Enum esriTextVerticalAlignment
        esriTVATop = 0
        esriTVACenter = 1
        esriTVABaseline = 2
        esriTVABottom = 3
    End Enum

    ' ==== active view and its events ====

    Public Delegate Sub IActiveViewEvents_ItemAddedEventHandler(ByVal Item As Object)
    Public Delegate Sub IActiveViewEvents_ItemDeletedEventHandler(ByVal Item As Object)
    Public Delegate Sub IActiveViewEvents_FocusMapChangedEventHandler()
    Public Delegate Sub IActiveViewEvents_ContentsChangedEventHandler()
    Public Delegate Sub IActiveViewEvents_ContentsClearedEventHandler()
    Public Delegate Sub IActiveViewEvents_SelectionChangedEventHandler()
    Public Delegate Sub IActiveViewEvents_ViewRefreshedEventHandler(ByVal View As IActiveView, ByVal phase As esriViewDrawPhase, ByVal Data As Object, ByVal Envelope As IEnvelope)

    Public Interface IActiveViewEvents_Event
        Event ItemAdded As IActiveViewEvents_ItemAddedEventHandler
        Event ItemDeleted As IActiveViewEvents_ItemDeletedEventHandler
        Event FocusMapChanged As IActiveViewEvents_FocusMapChangedEventHandler
        Event ContentsChanged As IActiveViewEvents_ContentsChangedEventHandler
        Event ContentsCleared As IActiveViewEvents_ContentsClearedEventHandler
        Event SelectionChanged As IActiveViewEvents_SelectionChangedEventHandler
        Event ViewRefreshed As IActiveViewEvents_ViewRefreshedEventHandler
    End Interface

    Public Interface IActiveView
        Property FocusMap() As IMap
        ReadOnly Property ScreenDisplay() As IScreenDisplay
        Sub ContentsChanged()
        Sub PartialRefresh(ByVal phase As esriViewDrawPhase, ByVal Data As Object, ByVal envelope As IEnvelope)
        Sub Refresh()
    End Interface

    ' ==== map ====

    Public Interface IMap
        Property Name() As String
        Property SpatialReference() As ISpatialReference
        Property MapScale() As Double
        Sub AddLayer(ByVal Layer As ILayer)
        Sub DeleteLayer(ByVal Layer As ILayer)
        ReadOnly Property LayerCount() As Integer
        ReadOnly Property Layer(ByVal Index As Integer) As ILayer
        ReadOnly Property Layers(Optional ByVal uid As IUID = Nothing, Optional ByVal recursive As Boolean = False) As IEnumLayer
        ReadOnly Property BasicGraphicsLayer() As IGraphicsLayer
        ReadOnly Property FeatureSelection() As ISelection
        ReadOnly Property SelectionCount() As Integer
        Sub ClearSelection()
    End Interface

    Public Interface IMaps
        ReadOnly Property Count() As Integer
        Default ReadOnly Property Item(ByVal Index As Integer) As IMap
        Sub Add(ByVal Map As IMap)
    End Interface

    Public Interface ISelection
    End Interface

    Public Interface ISelectionEvents
        Sub SelectionChanged()
    End Interface

    Public Interface IStandaloneTable
        Property Name() As String
        Property Table() As ITable
    End Interface

    Public Interface IStandaloneTableCollection
        Sub AddStandaloneTable(ByVal Table As IStandaloneTable)
        Sub RemoveStandaloneTable(ByVal Table As IStandaloneTable)
        ReadOnly Property StandaloneTable(ByVal Index As Integer) As IStandaloneTable
        ReadOnly Property StandaloneTableCount() As Integer
    End Interface

    Public Class MapClass
        Implements IMap, IActiveView, IActiveViewEvents_Event, IGraphicsContainer, ISelectionEvents, IStandaloneTableCollection

        Private ReadOnly mLayers As New List(Of ILayer)
        Private ReadOnly mTables As New List(Of IStandaloneTable)
        Private ReadOnly mGraphics As New CompositeGraphicsLayer
        Private ReadOnly mScreenDisplay As New ScreenDisplay
        Private mSpatialReference As ISpatialReference

        Public Event ItemAdded As IActiveViewEvents_ItemAddedEventHandler Implements IActiveViewEvents_Event.ItemAdded
        Public Event ItemDeleted As IActiveViewEvents_ItemDeletedEventHandler Implements IActiveViewEvents_Event.ItemDeleted
        Public Event FocusMapChanged As IActiveViewEvents_FocusMapChangedEventHandler Implements IActiveViewEvents_Event.FocusMapChanged
        Public Event ContentsChangedEvent As IActiveViewEvents_ContentsChangedEventHandler Implements IActiveViewEvents_Event.ContentsChanged
        Public Event ContentsCleared As IActiveViewEvents_ContentsClearedEventHandler Implements IActiveViewEvents_Event.ContentsCleared
        Public Event SelectionChangedEvent As IActiveViewEvents_SelectionChangedEventHandler Implements IActiveViewEvents_Event.SelectionChanged
        Public Event ViewRefreshed As IActiveViewEvents_ViewRefreshedEventHandler Implements IActiveViewEvents_Event.ViewRefreshed

        ' -- IMap --
        Public Property Name As String = "Layers" Implements IMap.Name
        Public Property SpatialReference() As ISpatialReference Implements IMap.SpatialReference
            Get
                Return mSpatialReference
            End Get
            Set(ByVal value As ISpatialReference)
                ' The map's display shows map coordinates in the map's spatial reference.
                mSpatialReference = value
                mScreenDisplay.DisplayTransformation.SpatialReference = value
            End Set
        End Property

        ''' <summary>
        ''' Ground distance to screen distance of the map's display at 96 pixels an inch: ground
        ''' metres a pixel (projected units, or degrees at the equator) over 0.0254 / 96 m. Setting
        ''' it zooms the display about its centre.
        ''' </summary>
        Public Property MapScale As Double Implements IMap.MapScale
            Get
                Dim t = DirectCast(mScreenDisplay.DisplayTransformation, DisplayTransformation)
                Return t.Resolution * MetresPerMapUnit() / (0.0254 / 96)
            End Get
            Set(ByVal value As Double)
                Dim t = DirectCast(mScreenDisplay.DisplayTransformation, DisplayTransformation)
                Dim current As Double = MapScale
                If current <= 0 OrElse value <= 0 Then Exit Property
                Dim f As Double = value / current
                Dim cx As Double = (t.BoundsXMin + t.BoundsXMax) / 2, cy As Double = (t.BoundsYMin + t.BoundsYMax) / 2
                Dim hw As Double = (t.BoundsXMax - t.BoundsXMin) / 2 * f, hh As Double = (t.BoundsYMax - t.BoundsYMin) / 2 * f
                t.BoundsXMin = cx - hw : t.BoundsXMax = cx + hw
                t.BoundsYMin = cy - hh : t.BoundsYMax = cy + hh
            End Set
        End Property

        Private Function MetresPerMapUnit() As Double
            If TypeOf mSpatialReference Is IProjectedCoordinateSystem Then Return CType(mSpatialReference, IProjectedCoordinateSystem).CoordinateUnit.MetersPerUnit
            If TypeOf mSpatialReference Is IGeographicCoordinateSystem Then Return 2 * Math.PI * 6378137.0 / 360
            Return 1
        End Function

        ''' <summary>New layers go on top (index 0), as the host adds them.</summary>
        Public Sub AddLayer(ByVal Layer As ILayer) Implements IMap.AddLayer
            If Layer Is Nothing Then Throw New ArgumentNullException("Layer")
            mLayers.Insert(0, Layer)
            RaiseEvent ItemAdded(Layer)
        End Sub

        Public Sub DeleteLayer(ByVal Layer As ILayer) Implements IMap.DeleteLayer
            If mLayers.Remove(Layer) Then
                RaiseEvent ItemDeleted(Layer)
            Else
                For Each l As ILayer In mLayers
                    Dim g As GroupLayer = TryCast(l, GroupLayer)
                    If g IsNot Nothing AndAlso g.RemoveNested(Layer) Then
                        RaiseEvent ItemDeleted(Layer)
                        Exit For
                    End If
                Next
            End If
        End Sub

        Public ReadOnly Property LayerCount() As Integer Implements IMap.LayerCount
            Get
                Return mLayers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(ByVal Index As Integer) As ILayer Implements IMap.Layer
            Get
                Return mLayers(Index)
            End Get
        End Property

        ''' <summary>
        ''' The layers (recursive: also those inside composite layers, after their parent) that
        ''' implement the interface whose id the UID holds; all layers when uid is Nothing.
        ''' </summary>
        Public ReadOnly Property Layers(Optional ByVal uid As IUID = Nothing, Optional ByVal recursive As Boolean = False) As IEnumLayer Implements IMap.Layers
            Get
                Dim filter As Guid = Guid.Empty
                If uid IsNot Nothing Then
                    Dim text As String = CStr(uid.Value)
                    If Not Guid.TryParse(text, filter) Then Throw New ArgumentException("Not an interface id: " & text)
                End If
                Dim found As New List(Of ILayer)
                CollectLayers(mLayers, filter, recursive, found)
                Return New EnumLayer(found)
            End Get
        End Property

        Private Shared Sub CollectLayers(ByVal source As IEnumerable(Of ILayer), ByVal filter As Guid, ByVal recursive As Boolean, ByVal found As List(Of ILayer))
            For Each l As ILayer In source
                If filter = Guid.Empty OrElse Array.Exists(l.GetType().GetInterfaces(), Function(t) t.GUID = filter) Then found.Add(l)
                If recursive AndAlso TypeOf l Is ICompositeLayer Then
                    Dim c As ICompositeLayer = CType(l, ICompositeLayer)
                    Dim children As New List(Of ILayer)
                    For i As Integer = 0 To c.Count - 1
                        children.Add(c.Layer(i))
                    Next
                    CollectLayers(children, filter, True, found)
                End If
            Next
        End Sub

        Friend Function AllFeatureLayers() As List(Of FeatureLayer)
            Dim all As New List(Of ILayer)
            CollectLayers(mLayers, Guid.Empty, True, all)
            Dim result As New List(Of FeatureLayer)
            For Each l As ILayer In all
                If TypeOf l Is FeatureLayer Then result.Add(CType(l, FeatureLayer))
            Next
            Return result
        End Function

        Public ReadOnly Property BasicGraphicsLayer() As IGraphicsLayer Implements IMap.BasicGraphicsLayer
            Get
                Return mGraphics
            End Get
        End Property

        ''' <summary>The selected features of all feature layers.</summary>
        Public ReadOnly Property FeatureSelection() As ISelection Implements IMap.FeatureSelection
            Get
                Dim features As New List(Of IFeature)
                For Each fl As FeatureLayer In AllFeatureLayers()
                    features.AddRange(fl.SelectedFeatures)
                Next
                Return New MapSelection(features)
            End Get
        End Property

        Public ReadOnly Property SelectionCount() As Integer Implements IMap.SelectionCount
            Get
                Dim n As Integer = 0
                For Each fl As FeatureLayer In AllFeatureLayers()
                    n += fl.SelectedFeatures.Count
                Next
                Return n
            End Get
        End Property

        Public Sub ClearSelection() Implements IMap.ClearSelection
            For Each fl As FeatureLayer In AllFeatureLayers()
                fl.SelectedFeatures.Clear()
            Next
        End Sub

        ' -- IActiveView --
        ''' <summary>A map is its own focus map; setting it has no effect.</summary>
        Public Property FocusMap() As IMap Implements IActiveView.FocusMap
            Get
                Return Me
            End Get
            Set(ByVal value As IMap)
            End Set
        End Property

        Public ReadOnly Property ScreenDisplay() As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Return mScreenDisplay
            End Get
        End Property

        Public Sub ContentsChanged() Implements IActiveView.ContentsChanged
            RaiseEvent ContentsChangedEvent()
        End Sub

        Public Sub PartialRefresh(ByVal phase As esriViewDrawPhase, ByVal Data As Object, ByVal envelope As IEnvelope) Implements IActiveView.PartialRefresh
            RaiseEvent ViewRefreshed(Me, phase, Data, envelope)
        End Sub

        Public Sub Refresh() Implements IActiveView.Refresh
            RaiseEvent ViewRefreshed(Me, CType(63, esriViewDrawPhase), Nothing, Nothing)
        End Sub

        ' -- ISelectionEvents --
        Public Sub SelectionChanged() Implements ISelectionEvents.SelectionChanged
            RaiseEvent SelectionChangedEvent()
        End Sub

        ' -- IGraphicsContainer: the basic graphics layer --
        Public Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer) Implements IGraphicsContainer.AddElement
            mGraphics.AddElement(Element, zorder)
        End Sub

        Public Sub DeleteElement(ByVal Element As IElement) Implements IGraphicsContainer.DeleteElement
            mGraphics.DeleteElement(Element)
        End Sub

        Public Function FindFrame(ByVal frameObject As Object) As Object Implements IGraphicsContainer.FindFrame
            Return mGraphics.FindFrame(frameObject)
        End Function

        Public Sub Reset() Implements IGraphicsContainer.Reset
            mGraphics.Reset()
        End Sub

        Public Function [Next]() As IElement Implements IGraphicsContainer.Next
            Return mGraphics.Next()
        End Function

        ' -- IStandaloneTableCollection --
        Public Sub AddStandaloneTable(ByVal Table As IStandaloneTable) Implements IStandaloneTableCollection.AddStandaloneTable
            If Table Is Nothing Then Throw New ArgumentNullException("Table")
            mTables.Add(Table)
            RaiseEvent ItemAdded(Table)
        End Sub

        Public Sub RemoveStandaloneTable(ByVal Table As IStandaloneTable) Implements IStandaloneTableCollection.RemoveStandaloneTable
            If mTables.Remove(Table) Then RaiseEvent ItemDeleted(Table)
        End Sub

        Public ReadOnly Property StandaloneTable(ByVal Index As Integer) As IStandaloneTable Implements IStandaloneTableCollection.StandaloneTable
            Get
                Return mTables(Index)
            End Get
        End Property

        Public ReadOnly Property StandaloneTableCount() As Integer Implements IStandaloneTableCollection.StandaloneTableCount
            Get
                Return mTables.Count
            End Get
        End Property
    End Class

    Public Class Map
        Inherits MapClass
    End Class

    Public Class Maps
        Implements IMaps

        Private ReadOnly mMaps As New List(Of IMap)

        Public ReadOnly Property Count() As Integer Implements IMaps.Count
            Get
                Return mMaps.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As IMap Implements IMaps.Item
            Get
                Return mMaps(Index)
            End Get
        End Property

        Public Sub Add(ByVal Map As IMap) Implements IMaps.Add
            mMaps.Add(Map)
        End Sub
    End Class

    ''' <summary>The map's selected features, enumerated with Reset and Next.</summary>
    Public Class MapSelection
        Implements ISelection, IEnumFeature

        Private ReadOnly mFeatures As List(Of IFeature)
        Private mIndex As Integer

        Public Sub New(ByVal features As IEnumerable(Of IFeature))
            mFeatures = New List(Of IFeature)(features)
        End Sub

        Public Function [Next]() As IFeature Implements IEnumFeature.Next
            If mIndex >= mFeatures.Count Then Return Nothing
            mIndex += 1
            Return mFeatures(mIndex - 1)
        End Function

        Public Sub Reset() Implements IEnumFeature.Reset
            mIndex = 0
        End Sub
    End Class

    ''' <summary>A table shown in the map; as a table and dataset it stands for the table it holds.</summary>
    Public Class StandaloneTable
        Implements IStandaloneTable, ITable, IDataset

        Private mName As String

        ''' <summary>The name given, else the name of the table's dataset.</summary>
        Public Property Name() As String Implements IStandaloneTable.Name
            Get
                If mName IsNot Nothing OrElse Table Is Nothing Then Return mName
                Return CType(Table, IDataset).Name
            End Get
            Set(ByVal value As String)
                mName = value
            End Set
        End Property

        Public Property Table As ITable Implements IStandaloneTable.Table

        Private ReadOnly Property Source() As ITable
            Get
                If Table Is Nothing Then Throw New InvalidOperationException("The standalone table holds no table.")
                Return Table
            End Get
        End Property

        Private ReadOnly Property SourceDataset() As IDataset
            Get
                Return CType(Source, IDataset)
            End Get
        End Property

        ' -- ITable --
        Public ReadOnly Property Fields() As IFields Implements IClass.Fields
            Get
                Return Source.Fields
            End Get
        End Property

        Public ReadOnly Property OIDFieldName() As String Implements IClass.OIDFieldName
            Get
                Return Source.OIDFieldName
            End Get
        End Property

        Public ReadOnly Property CLSID() As UID Implements IClass.CLSID
            Get
                Return Source.CLSID
            End Get
        End Property

        Public ReadOnly Property EXTCLSID() As UID Implements IClass.EXTCLSID
            Get
                Return Source.EXTCLSID
            End Get
        End Property

        Public ReadOnly Property Extension() As Object Implements IClass.Extension
            Get
                Return Source.Extension
            End Get
        End Property

        Public Function FindField(ByVal FieldName As String) As Integer Implements IClass.FindField
            Return Source.FindField(FieldName)
        End Function

        Public Sub AddField(ByVal Field As IField) Implements IClass.AddField
            Source.AddField(Field)
        End Sub

        Public Function CreateRow() As IRow Implements ITable.CreateRow
            Return Source.CreateRow()
        End Function

        Public Function CreateRowBuffer() As IRowBuffer Implements ITable.CreateRowBuffer
            Return Source.CreateRowBuffer()
        End Function

        Public Function Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean) As ICursor Implements ITable.Search
            Return Source.Search(QueryFilter, Recycling)
        End Function

        Public Function Update(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean) As ICursor Implements ITable.Update
            Return Source.Update(QueryFilter, Recycling)
        End Function

        Public Function Insert(ByVal UseBuffering As Boolean) As ICursor Implements ITable.Insert
            Return Source.Insert(UseBuffering)
        End Function

        Public Function RowCount(ByVal QueryFilter As IQueryFilter) As Integer Implements ITable.RowCount
            Return Source.RowCount(QueryFilter)
        End Function

        Public Sub DeleteSearchedRows(ByVal QueryFilter As IQueryFilter) Implements ITable.DeleteSearchedRows
            Source.DeleteSearchedRows(QueryFilter)
        End Sub

        ' -- IDataset --
        Private ReadOnly Property DatasetName() As String Implements IDataset.Name
            Get
                Return SourceDataset.Name
            End Get
        End Property

        Public ReadOnly Property Type() As esriDatasetType Implements IDataset.Type
            Get
                Return SourceDataset.Type
            End Get
        End Property

        Public ReadOnly Property Category() As String Implements IDataset.Category
            Get
                Return SourceDataset.Category
            End Get
        End Property

        Public ReadOnly Property Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return SourceDataset.Workspace
            End Get
        End Property

        Public ReadOnly Property FullName() As IName Implements IDataset.FullName
            Get
                Return SourceDataset.FullName
            End Get
        End Property

        Public ReadOnly Property Subsets() As IEnumDataset Implements IDataset.Subsets
            Get
                Return SourceDataset.Subsets
            End Get
        End Property

        Public Function CanRename() As Boolean Implements IDataset.CanRename
            Return SourceDataset.CanRename()
        End Function

        Public Sub Rename(ByVal NewName As String) Implements IDataset.Rename
            SourceDataset.Rename(NewName)
        End Sub

        Public Sub Delete() Implements IDataset.Delete
            SourceDataset.Delete()
        End Sub

        Public Function Copy(ByVal CopyName As String, ByVal CopyWorkspace As IWorkspace) As IDataset Implements IDataset.Copy
            Return SourceDataset.Copy(CopyName, CopyWorkspace)
        End Function
    End Class

    ' ==== layers ====

    <Guid("34C20002-4D3C-11D0-92D8-00805F7C28B0")>
    Public Interface ILayer
        Property Name() As String
        ReadOnly Property Valid() As Boolean
        Property Visible() As Boolean
    End Interface

    <Guid("40A9E885-5533-11d0-98BE-00805F7CED21")>
    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass() As IFeatureClass
        ReadOnly Property DataSourceType() As String
        Property Selectable() As Boolean
    End Interface

    <Guid("E156D7E5-22AF-11D3-9F99-00C04F6BC78E")>
    Public Interface IGeoFeatureLayer
        Inherits IFeatureLayer
        Property Renderer() As IFeatureRenderer
        Property AnnotationProperties() As IAnnotateLayerPropertiesCollection
        Property DisplayAnnotation() As Boolean
    End Interface

    <Guid("6CA416B1-E160-11D2-9F4E-00C04F6BC78E")>
    Public Interface IDataLayer
        Property DataSourceName() As IName
    End Interface

    Public Interface ICompositeLayer
        ReadOnly Property Count() As Integer
        ReadOnly Property Layer(ByVal Index As Integer) As ILayer
    End Interface

    Public Interface ICompositeLayer2
        Inherits ICompositeLayer
        Property Expanded() As Boolean
    End Interface

    <Guid("EDAD6644-1810-11D1-86AE-0000F8751720")>
    Public Interface IGroupLayer
        Inherits ILayer
        Sub Add(ByVal Layer As ILayer)
        Property Expanded() As Boolean
    End Interface

    Public Interface IEnumLayer
        Function [Next]() As ILayer
        Sub Reset()
    End Interface

    Public Interface IFeatureSelection
        Sub Add(ByVal Feature As IFeature)
        Sub Clear()
        Sub SelectionChanged()
        ReadOnly Property SelectionSet() As ISelectionSet
    End Interface

    Public Interface ILegendGroup
        Property Visible() As Boolean
    End Interface

    Public Interface ILegendInfo
        ReadOnly Property LegendGroup(ByVal Index As Integer) As ILegendGroup
    End Interface

    Public Interface ISymbolLevels
        Property UseSymbolLevels() As Boolean
    End Interface

    Public Interface IGraphicsLayer
        Sub Activate(ByVal Display As IScreenDisplay)
        Sub Deactivate()
    End Interface

    Public Interface IGraphicsLayerScale
        Property ReferenceScale() As Double
        Property Units() As esriUnits
    End Interface

    Public Interface IAnnotationLayer
        Sub BeginAddElements()
        Sub DoAddElements(ByVal elements As IElementCollection, ByVal Index As Integer)
        Sub EndAddElements()
    End Interface

    Public Interface IAnnotationClassExtension
        ReadOnly Property Symbol(ByVal SymbolID As Integer) As ISymbol
    End Interface

    Public Class EnumLayer
        Implements IEnumLayer

        Private ReadOnly mLayers As List(Of ILayer)
        Private mIndex As Integer

        Public Sub New(ByVal layers As IEnumerable(Of ILayer))
            mLayers = New List(Of ILayer)(layers)
        End Sub

        Public Function [Next]() As ILayer Implements IEnumLayer.Next
            If mIndex >= mLayers.Count Then Return Nothing
            mIndex += 1
            Return mLayers(mIndex - 1)
        End Function

        Public Sub Reset() Implements IEnumLayer.Reset
            mIndex = 0
        End Sub
    End Class

    Public Class LegendGroup
        Implements ILegendGroup

        Public Property Visible As Boolean = True Implements ILegendGroup.Visible
    End Class

    ''' <summary>A layer over a feature class; it keeps its renderer, labels and selected features.</summary>
    Public Class FeatureLayer
        Implements IGeoFeatureLayer, IFeatureSelection, IDataLayer, ILegendInfo, ISymbolLevels

        Private mDataSourceName As IName
        Private ReadOnly mLegendGroup As New LegendGroup
        Private ReadOnly mSelected As New List(Of IFeature)

        ''' <summary>The selected features; a deleted feature has left them, as in the host.</summary>
        Friend ReadOnly Property SelectedFeatures() As List(Of IFeature)
            Get
                mSelected.RemoveAll(Function(f) TypeOf f Is Row AndAlso (CType(f, Row).DataRow.RowState And (DataRowState.Deleted Or DataRowState.Detached)) <> 0)
                Return mSelected
            End Get
        End Property

        Public Sub New()
            ' A new layer has one label class, as the host gives it.
            Dim labels As New AnnotateLayerPropertiesCollection
            Dim defaultClass As New LabelEngineLayerProperties
            defaultClass.Class = "Default"
            labels.Add(defaultClass)
            AnnotationProperties = labels
        End Sub

        Public Property Name As String = "" Implements ILayer.Name

        Public ReadOnly Property Valid() As Boolean Implements ILayer.Valid
            Get
                Return FeatureClass IsNot Nothing
            End Get
        End Property

        Public Property Visible As Boolean = True Implements ILayer.Visible
        Public Property FeatureClass As IFeatureClass Implements IFeatureLayer.FeatureClass

        ''' <summary>The category of the layer's feature class, e.g. "Personal Geodatabase Feature Class".</summary>
        Public ReadOnly Property DataSourceType() As String Implements IFeatureLayer.DataSourceType
            Get
                If FeatureClass Is Nothing Then Return ""
                Return CType(FeatureClass, IDataset).Category
            End Get
        End Property

        Public Property Selectable As Boolean = True Implements IFeatureLayer.Selectable
        Public Property Renderer As IFeatureRenderer Implements IGeoFeatureLayer.Renderer
        Public Property AnnotationProperties As IAnnotateLayerPropertiesCollection Implements IGeoFeatureLayer.AnnotationProperties
        Public Property DisplayAnnotation As Boolean Implements IGeoFeatureLayer.DisplayAnnotation

        ' -- IFeatureSelection --
        Public Sub Add(ByVal Feature As IFeature) Implements IFeatureSelection.Add
            If Feature IsNot Nothing AndAlso Not SelectedFeatures.Contains(Feature) Then SelectedFeatures.Add(Feature)
        End Sub

        Public Sub Clear() Implements IFeatureSelection.Clear
            SelectedFeatures.Clear()
        End Sub

        Public Sub SelectionChanged() Implements IFeatureSelection.SelectionChanged
            ' Listeners hear of selection changes through the map's events; nothing to redraw here.
        End Sub

        ''' <summary>The layer's selected features as a selection set on its feature class (taken when asked).</summary>
        Public ReadOnly Property SelectionSet() As ISelectionSet Implements IFeatureSelection.SelectionSet
            Get
                If FeatureClass Is Nothing Then Throw New InvalidOperationException("The layer has no feature class.")
                ' A new set is built on every read, so adding OIDs to the returned set leaves the
                ' layer's selection unchanged. In ArcObjects this property gives the layer's own
                ' selection set.
                Dim result As New ESRI.ArcGIS.Geodatabase.SelectionSet(CType(FeatureClass, ITable))
                For Each f As IFeature In SelectedFeatures
                    result.Add(f.OID)
                Next
                Return result
            End Get
        End Property

        ' -- IDataLayer --
        Public Property DataSourceName() As IName Implements IDataLayer.DataSourceName
            Get
                ' The name of the layer's feature class unless another name was set.
                If mDataSourceName Is Nothing AndAlso FeatureClass IsNot Nothing Then Return CType(FeatureClass, IDataset).FullName
                Return mDataSourceName
            End Get
            Set(ByVal value As IName)
                mDataSourceName = value
            End Set
        End Property

        ' -- ILegendInfo --
        Public ReadOnly Property LegendGroup(ByVal Index As Integer) As ILegendGroup Implements ILegendInfo.LegendGroup
            Get
                If Index <> 0 Then Throw New ArgumentOutOfRangeException("Index")
                Return mLegendGroup
            End Get
        End Property

        ' -- ISymbolLevels --
        Public Property UseSymbolLevels As Boolean Implements ISymbolLevels.UseSymbolLevels
    End Class

    Public Class FeatureLayerClass
        Inherits FeatureLayer
    End Class

    ''' <summary>An annotation layer over an annotation feature class.</summary>
    Public Class FDOGraphicsLayer
        Inherits FeatureLayer
        Implements IAnnotationLayer, IGraphicsLayer, ICompositeLayer2

        Private mDisplay As IScreenDisplay
        Private mAdding As Boolean

        Public Sub BeginAddElements() Implements IAnnotationLayer.BeginAddElements
            mAdding = True
        End Sub

        ''' <summary>The reference scale the annotation's text sizes are given at (what the add-in creates its classes with).</summary>
        Public Property ReferenceScale As Double = 24000.0

        ''' <summary>
        ''' Stores each text element as a feature of the annotation class: the text, its symbol's
        ''' font, size, alignment and angle, and as shape the polygon the text covers at the
        ''' reference scale.
        ''' </summary>
        Public Sub DoAddElements(ByVal elements As IElementCollection, ByVal Index As Integer) Implements IAnnotationLayer.DoAddElements
            If FeatureClass Is Nothing Then Throw New InvalidOperationException("The annotation layer has no feature class.")
            Dim collection As ElementCollection = TryCast(elements, ElementCollection)
            If collection Is Nothing Then Throw New ArgumentException("Not an element collection.", "elements")
            For Each element As IElement In collection.Elements
                Dim text As TextElement = TryCast(element, TextElement)
                If text Is Nothing Then Throw New ArgumentException("Only text elements can be stored as annotation.")
                StoreText(text)
            Next
        End Sub

        Private Sub StoreText(ByVal element As TextElement)
            Dim anchor As IPoint = TryCast(element.Geometry, IPoint)
            If anchor Is Nothing Then Throw New ArgumentException("A text element needs a point to be stored as annotation.")
            ' The class's own symbol (shared symbol) when the element names one, else the element's symbol.
            Dim symbolID As Integer = 0
            Dim symbol As ITextSymbol = element.Symbol
            For Each kv As KeyValuePair(Of Integer, ISymbol) In element.SharedSymbols
                If TypeOf kv.Value Is ITextSymbol Then
                    symbolID = kv.Key
                    symbol = CType(kv.Value, ITextSymbol)
                    Exit For
                End If
            Next
            Dim font As stdole.IFontDisp = symbol.Font
            ' The element's own symbol turns with the element; a shared symbol keeps the class's angle.
            Dim angle As Double = If(symbol Is element.Symbol, symbol.Angle, symbol.Angle + element.Angle)

            Dim feature As IFeature = FeatureClass.CreateFeature()
            feature.Shape = TextOutline(anchor, element.Text, symbol, angle)
            ' The Element blob field is never written here. In a geodatabase, annotation features
            ' keep their serialised text element in that field.
            SetIfPresent(feature, "FeatureID", DBNull.Value)
            SetIfPresent(feature, "ZOrder", 0)
            SetIfPresent(feature, "AnnotationClassID", 0)
            SetIfPresent(feature, "SymbolID", symbolID)
            SetIfPresent(feature, "Status", 0)
            SetIfPresent(feature, "TextString", element.Text)
            If font IsNot Nothing Then
                SetIfPresent(feature, "FontName", font.Name)
                SetIfPresent(feature, "Bold", If(font.Bold, 1, 0))
                SetIfPresent(feature, "Italic", If(font.Italic, 1, 0))
                SetIfPresent(feature, "Underline", If(font.Underline, 1, 0))
            End If
            SetIfPresent(feature, "FontSize", symbol.Size)
            SetIfPresent(feature, "HorizontalAlignment", CInt(symbol.HorizontalAlignment))
            SetIfPresent(feature, "VerticalAlignment", CInt(symbol.VerticalAlignment))
            SetIfPresent(feature, "XOffset", 0.0)
            SetIfPresent(feature, "YOffset", 0.0)
            SetIfPresent(feature, "Angle", angle)
            feature.Store()
        End Sub

        Private Shared Sub SetIfPresent(ByVal feature As IFeature, ByVal name As String, ByVal value As Object)
            Dim i As Integer = feature.Fields.FindField(name)
            If i >= 0 Then feature.Value(i) = value
        End Sub

        ''' <summary>
        ''' The box the text covers: its height is the symbol size (points) at the reference scale,
        ''' its width 0.6 of that per character, placed by the alignment about the anchor and turned
        ''' by the angle (degrees, counter-clockwise) about it.
        ''' </summary>
        Private Function TextOutline(ByVal anchor As IPoint, ByVal text As String, ByVal symbol As ITextSymbol, ByVal angle As Double) As IPolygon
            Dim sr As ISpatialReference = anchor.SpatialReference
            If sr Is Nothing Then sr = CType(FeatureClass, IGeoDataset).SpatialReference
            ' The outline is an estimate, not the font's real glyph extents that ArcMap measures,
            ' so shapes differ from the host's. For example, size 10 at reference scale 24000 in a
            ' metre projection gives h = 10/72 × 0.0254 × 24000 ≈ 84.67 m, and "AB" gets w = 0.6 ×
            ' 84.67 × 2 ≈ 101.6 m.
            Dim meters As Double = symbol.Size / 72.0 * 0.0254 * ReferenceScale
            Dim unitMeters As Double = 1.0
            If TypeOf sr Is IGeographicCoordinateSystem Then
                unitMeters = 111320.0
            ElseIf TypeOf sr Is IProjectedCoordinateSystem Then
                unitMeters = CType(sr, IProjectedCoordinateSystem).CoordinateUnit.MetersPerUnit
            End If
            Dim h As Double = meters / unitMeters
            Dim w As Double = 0.6 * h * Math.Max(If(text, "").Length, 1)
            Dim x0 As Double, y0 As Double
            Select Case symbol.HorizontalAlignment
                Case esriTextHorizontalAlignment.esriTHALeft : x0 = 0
                Case esriTextHorizontalAlignment.esriTHARight : x0 = -w
                Case Else : x0 = -w / 2
            End Select
            Select Case symbol.VerticalAlignment
                Case esriTextVerticalAlignment.esriTVATop : y0 = -h
                Case esriTextVerticalAlignment.esriTVACenter : y0 = -h / 2
                Case Else : y0 = 0
            End Select
            Dim r As Double = angle * Math.PI / 180.0
            Dim ring As New List(Of NetTopologySuite.Geometries.Coordinate)
            ' Clockwise: lower left, upper left, upper right, lower right, lower left.
            For Each c As Double() In {New Double() {x0, y0}, New Double() {x0, y0 + h}, New Double() {x0 + w, y0 + h}, New Double() {x0 + w, y0}, New Double() {x0, y0}}
                ring.Add(New NetTopologySuite.Geometries.Coordinate(anchor.X + c(0) * Math.Cos(r) - c(1) * Math.Sin(r), anchor.Y + c(0) * Math.Sin(r) + c(1) * Math.Cos(r)))
            Next
            Dim polygon As New PolygonClass
            polygon.Parts.Add(ring)
            polygon.SpatialReference = sr
            Return polygon
        End Function

        Public Sub EndAddElements() Implements IAnnotationLayer.EndAddElements
            mAdding = False
        End Sub

        Public Sub Activate(ByVal Display As IScreenDisplay) Implements IGraphicsLayer.Activate
            mDisplay = Display
        End Sub

        Public Sub Deactivate() Implements IGraphicsLayer.Deactivate
            mDisplay = Nothing
        End Sub

        ''' <summary>
        ''' This is always 0, so recursive layer walks find no sublayers under an annotation layer.
        ''' In ArcMap an annotation layer is a composite with one sublayer for each annotation
        ''' class.
        ''' </summary>
        Public ReadOnly Property Count() As Integer Implements ICompositeLayer.Count
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property Layer(ByVal Index As Integer) As ILayer Implements ICompositeLayer.Layer
            Get
                Throw New ArgumentOutOfRangeException("Index")
            End Get
        End Property

        Public Property Expanded As Boolean Implements ICompositeLayer2.Expanded
    End Class

    Public Class GroupLayer
        Implements IGroupLayer, ICompositeLayer2

        Private ReadOnly mLayers As New List(Of ILayer)

        Public Property Name As String = "New Group Layer" Implements ILayer.Name

        Public ReadOnly Property Valid() As Boolean Implements ILayer.Valid
            Get
                Return True
            End Get
        End Property

        Public Property Visible As Boolean = True Implements ILayer.Visible

        ''' <summary>Adds the layer below those already in the group.</summary>
        Public Sub Add(ByVal Layer As ILayer) Implements IGroupLayer.Add
            If Layer Is Nothing Then Throw New ArgumentNullException("Layer")
            mLayers.Add(Layer)
        End Sub

        Friend Function RemoveNested(ByVal Layer As ILayer) As Boolean
            If mLayers.Remove(Layer) Then Return True
            For Each l As ILayer In mLayers
                Dim g As GroupLayer = TryCast(l, GroupLayer)
                If g IsNot Nothing AndAlso g.RemoveNested(Layer) Then Return True
            Next
            Return False
        End Function

        Public Property Expanded As Boolean Implements IGroupLayer.Expanded, ICompositeLayer2.Expanded

        Public ReadOnly Property Count() As Integer Implements ICompositeLayer.Count
            Get
                Return mLayers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(ByVal Index As Integer) As ILayer Implements ICompositeLayer.Layer
            Get
                Return mLayers(Index)
            End Get
        End Property
    End Class

    ' ==== renderers ====

    Public Interface IFeatureRenderer
    End Interface

    Public Interface ISimpleRenderer
        Property Symbol() As ISymbol
    End Interface

    Public Interface IUniqueValueRenderer
        Property Field(ByVal Index As Integer) As String
        ReadOnly Property ValueCount() As Integer
        ReadOnly Property Value(ByVal Index As Integer) As String
        Property Symbol(ByVal Val As String) As ISymbol
        Sub AddValue(ByVal Value As String, ByVal Heading As String, ByVal Symbol As ISymbol)
        Sub RemoveValue(ByVal Value As String)
    End Interface

    Public Interface IClassBreaksRenderer
        Property Field() As String
        Property BreakCount() As Integer
        Property SortClassesAscending() As Boolean
        Property Break(ByVal Index As Integer) As Double
        Property Symbol(ByVal Index As Integer) As ISymbol
        Property Label(ByVal Index As Integer) As String
    End Interface

    Public Interface IClassBreaksUIProperties
        Property ColorRamp() As String
        Property LowBreak(ByVal Index As Integer) As Double
    End Interface

    Public Interface IMapLevel
        Property MapLevel() As Integer
    End Interface

    Public Class SimpleRenderer
        Implements ISimpleRenderer, IFeatureRenderer

        Public Property Symbol As ISymbol Implements ISimpleRenderer.Symbol
    End Class

    Public Class UniqueValueRenderer
        Implements IUniqueValueRenderer, IFeatureRenderer

        Private ReadOnly mFields As New Dictionary(Of Integer, String)
        Private ReadOnly mValues As New List(Of String)
        Private ReadOnly mSymbols As New Dictionary(Of String, ISymbol)

        Public Property Field(ByVal Index As Integer) As String Implements IUniqueValueRenderer.Field
            Get
                Dim f As String = Nothing
                mFields.TryGetValue(Index, f)
                Return f
            End Get
            Set(ByVal value As String)
                mFields(Index) = value
            End Set
        End Property

        Public ReadOnly Property ValueCount() As Integer Implements IUniqueValueRenderer.ValueCount
            Get
                Return mValues.Count
            End Get
        End Property

        Public ReadOnly Property Value(ByVal Index As Integer) As String Implements IUniqueValueRenderer.Value
            Get
                Return mValues(Index)
            End Get
        End Property

        Public Property Symbol(ByVal Val As String) As ISymbol Implements IUniqueValueRenderer.Symbol
            Get
                If Not mSymbols.ContainsKey(Val) Then Throw New ArgumentException("No such value in the renderer: " & Val)
                Return mSymbols(Val)
            End Get
            Set(ByVal value As ISymbol)
                If Not mSymbols.ContainsKey(Val) Then Throw New ArgumentException("No such value in the renderer: " & Val)
                mSymbols(Val) = value
            End Set
        End Property

        Public Sub AddValue(ByVal Value As String, ByVal Heading As String, ByVal Symbol As ISymbol) Implements IUniqueValueRenderer.AddValue
            If mSymbols.ContainsKey(Value) Then Throw New ArgumentException("Value already in the renderer: " & Value)
            ' Heading is not kept here. In ArcObjects it names the legend heading under which the
            ' value is listed.
            mValues.Add(Value)
            mSymbols(Value) = Symbol
        End Sub

        Public Sub RemoveValue(ByVal Value As String) Implements IUniqueValueRenderer.RemoveValue
            If mValues.Remove(Value) Then mSymbols.Remove(Value)
        End Sub
    End Class

    Public Class ClassBreaksRenderer
        Implements IClassBreaksRenderer, IClassBreaksUIProperties, IFeatureRenderer

        Private mBreaks(-1) As Double
        Private mLowBreaks(-1) As Double
        Private mSymbols(-1) As ISymbol
        Private mLabels(-1) As String

        Public Property Field As String = "" Implements IClassBreaksRenderer.Field

        ''' <summary>Setting the count sizes the classes; each class keeps its break, symbol and label.</summary>
        Public Property BreakCount() As Integer Implements IClassBreaksRenderer.BreakCount
            Get
                Return mBreaks.Length
            End Get
            Set(ByVal value As Integer)
                ReDim Preserve mBreaks(value - 1)
                ReDim Preserve mLowBreaks(value - 1)
                ReDim Preserve mSymbols(value - 1)
                ReDim Preserve mLabels(value - 1)
            End Set
        End Property

        Public Property SortClassesAscending As Boolean = True Implements IClassBreaksRenderer.SortClassesAscending
        Public Property Break(ByVal Index As Integer) As Double Implements IClassBreaksRenderer.Break
            Get
                Return mBreaks(Index)
            End Get
            Set(ByVal value As Double)
                mBreaks(Index) = value
            End Set
        End Property

        Public Property Symbol(ByVal Index As Integer) As ISymbol Implements IClassBreaksRenderer.Symbol
            Get
                Return mSymbols(Index)
            End Get
            Set(ByVal value As ISymbol)
                mSymbols(Index) = value
            End Set
        End Property

        Public Property Label(ByVal Index As Integer) As String Implements IClassBreaksRenderer.Label
            Get
                Return mLabels(Index)
            End Get
            Set(ByVal value As String)
                mLabels(Index) = value
            End Set
        End Property

        Public Property ColorRamp As String = "" Implements IClassBreaksUIProperties.ColorRamp
        Public Property LowBreak(ByVal Index As Integer) As Double Implements IClassBreaksUIProperties.LowBreak
            Get
                Return mLowBreaks(Index)
            End Get
            Set(ByVal value As Double)
                mLowBreaks(Index) = value
            End Set
        End Property
    End Class

    ' ==== table histogram ====

    Public Interface IHistogram
        Sub GetHistogram(ByRef doubleArrayValues As Object, ByRef longArrayFrequencies As Object)
    End Interface

    Public Interface ITableHistogram
        Property Field() As String
        Property Table() As ITable
    End Interface

    Public Class TableHistogramClass
        Implements ITableHistogram, IHistogram

        Public Property Field As String = "" Implements ITableHistogram.Field
        Public Property Table As ITable Implements ITableHistogram.Table

        ''' <summary>The distinct non-null values of Field over the whole table, ascending, with how often each occurs.</summary>
        Public Sub GetHistogram(ByRef doubleArrayValues As Object, ByRef longArrayFrequencies As Object) Implements IHistogram.GetHistogram
            If Table Is Nothing Then Throw New InvalidOperationException("The histogram has no table.")
            Dim index As Integer = Table.FindField(Field)
            If index < 0 Then Throw New ArgumentException("No field " & Field & " in the table.")
            Dim counts As New SortedDictionary(Of Double, Integer)
            Dim cursor As ICursor = Table.Search(Nothing, False)
            Dim row As IRow = cursor.NextRow()
            While row IsNot Nothing
                Dim v As Object = row.Value(index)
                If v IsNot Nothing AndAlso Not TypeOf v Is DBNull Then
                    Dim d As Double = Convert.ToDouble(v, Globalization.CultureInfo.InvariantCulture)
                    Dim n As Integer = 0
                    counts.TryGetValue(d, n)
                    counts(d) = n + 1
                End If
                row = cursor.NextRow()
            End While
            Dim values(counts.Count - 1) As Double
            Dim frequencies(counts.Count - 1) As Integer
            Dim i As Integer = 0
            For Each kv As KeyValuePair(Of Double, Integer) In counts
                values(i) = kv.Key
                frequencies(i) = kv.Value
                i += 1
            Next
            doubleArrayValues = values
            longArrayFrequencies = frequencies
        End Sub
    End Class

    ' ==== labels and annotation ====

    Public Interface IAnnotateLayerProperties
        Property [Class]() As String
    End Interface

    Public Interface ILabelEngineLayerProperties
        Property Expression() As String
        Property Symbol() As ITextSymbol
        Property SymbolID() As Integer
    End Interface

    Public Interface IAnnotateLayerPropertiesCollection
        Sub Add(ByVal Item As IAnnotateLayerProperties)
        Sub QueryItem(ByVal Index As Integer, ByRef Item As IAnnotateLayerProperties, ByRef placedElements As IElementCollection, ByRef unplacedElements As IElementCollection)
    End Interface

    Public Interface IOverposterProperties
    End Interface

    Public Interface IAnnotationLayerFactory
        Function CreateAnnotationLayer(ByVal workspace As IFeatureWorkspace, ByVal featureDataset As IFeatureDataset, ByVal Name As String, ByVal geometryDef As IGeometryDef, ByVal instanceCLSID As IUID, ByVal annoLayerPropsColl As IAnnotateLayerPropertiesCollection, ByVal graphicsLayerScale As IGraphicsLayerScale, ByVal symbolCollection As ISymbolCollection, ByVal featureLinked As Boolean, ByVal linkWithOwnership As Boolean, ByVal useMapSettings As Boolean, ByVal autoCreate As Boolean, ByVal overposterProperties As IOverposterProperties, ByVal configKeyword As String) As IAnnotationLayer
    End Interface

    Public Interface IFDOGraphicsLayerFactory
        Function OpenGraphicsLayer(ByVal workspace As IFeatureWorkspace, ByVal featureDataset As IFeatureDataset, ByVal Name As String) As ILayer
    End Interface

    Public Class LabelEngineLayerProperties
        Implements IAnnotateLayerProperties, ILabelEngineLayerProperties

        Public Property [Class] As String = "" Implements IAnnotateLayerProperties.Class
        Public Property Expression As String = "" Implements ILabelEngineLayerProperties.Expression
        Public Property Symbol As ITextSymbol = New TextSymbol Implements ILabelEngineLayerProperties.Symbol
        Public Property SymbolID As Integer Implements ILabelEngineLayerProperties.SymbolID
    End Class

    Public Class AnnotateLayerPropertiesCollection
        Implements IAnnotateLayerPropertiesCollection

        Private ReadOnly mItems As New List(Of IAnnotateLayerProperties)

        Public Sub Add(ByVal Item As IAnnotateLayerProperties) Implements IAnnotateLayerPropertiesCollection.Add
            mItems.Add(Item)
        End Sub

        ''' <summary>Gives the label class at Index; no elements are placed, since nothing is drawn.</summary>
        Public Sub QueryItem(ByVal Index As Integer, ByRef Item As IAnnotateLayerProperties, ByRef placedElements As IElementCollection, ByRef unplacedElements As IElementCollection) Implements IAnnotateLayerPropertiesCollection.QueryItem
            Item = mItems(Index)
            placedElements = New ElementCollection
            unplacedElements = New ElementCollection
        End Sub
    End Class

    Public Class BasicOverposterProperties
        Implements IOverposterProperties
    End Class

    Public Class GraphicsLayerScale
        Implements IGraphicsLayerScale

        Public Property ReferenceScale As Double Implements IGraphicsLayerScale.ReferenceScale
        Public Property Units As esriUnits Implements IGraphicsLayerScale.Units
    End Class

    Public Class FDOGraphicsLayerFactory
        Implements IFDOGraphicsLayerFactory, IAnnotationLayerFactory

        ''' <summary>An annotation layer over the workspace's annotation class of that name, named by its alias.</summary>
        Public Function OpenGraphicsLayer(ByVal workspace As IFeatureWorkspace, ByVal featureDataset As IFeatureDataset, ByVal Name As String) As ILayer Implements IFDOGraphicsLayerFactory.OpenGraphicsLayer
            If workspace Is Nothing Then Throw New ArgumentNullException("workspace")
            Dim fc As IFeatureClass = workspace.OpenFeatureClass(Name)
            If fc.FeatureType <> esriFeatureType.esriFTAnnotation Then Throw New ArgumentException("Not an annotation class: " & Name)
            Dim layer As New FDOGraphicsLayer
            layer.FeatureClass = fc
            layer.Name = fc.AliasName
            Return layer
        End Function

        Public Function CreateAnnotationLayer(ByVal workspace As IFeatureWorkspace, ByVal featureDataset As IFeatureDataset, ByVal Name As String, ByVal geometryDef As IGeometryDef, ByVal instanceCLSID As IUID, ByVal annoLayerPropsColl As IAnnotateLayerPropertiesCollection, ByVal graphicsLayerScale As IGraphicsLayerScale, ByVal symbolCollection As ISymbolCollection, ByVal featureLinked As Boolean, ByVal linkWithOwnership As Boolean, ByVal useMapSettings As Boolean, ByVal autoCreate As Boolean, ByVal overposterProperties As IOverposterProperties, ByVal configKeyword As String) As IAnnotationLayer Implements IAnnotationLayerFactory.CreateAnnotationLayer
            If workspace Is Nothing Then Throw New ArgumentNullException("workspace")
            ' The annotation class: its required fields, the shape taking the geometry definition given.
            Dim description As New AnnotationFeatureClassDescription
            Dim fields As IFields = description.RequiredFields
            Dim shapeIndex As Integer = fields.FindField(description.ShapeFieldName)
            If geometryDef IsNot Nothing Then CType(fields.Field(shapeIndex), FieldClass).GeometryDef = geometryDef
            ' The add-in creates its annotation classes inside a feature dataset.
            If featureDataset Is Nothing Then Throw New ArgumentNullException("featureDataset")
            ' A Nothing featureDataset has already thrown just above. The ArcObjects factory can
            ' instead create a standalone annotation class directly in the workspace.
            Dim fc As IFeatureClass = featureDataset.CreateFeatureClass(Name, fields, Nothing, Nothing, esriFeatureType.esriFTAnnotation, description.ShapeFieldName, configKeyword)
            ' The class keeps its text symbols (the geodatabase saves them with the class).
            If symbolCollection IsNot Nothing Then
                Dim anno As AnnoClass = TryCast(fc.Extension, AnnoClass)
                If anno Is Nothing Then Throw New InvalidOperationException("The new class has no annotation extension: " & Name)
                anno.SymbolCollection = symbolCollection
            End If
            Dim layer As New FDOGraphicsLayer
            layer.FeatureClass = fc
            layer.Name = fc.AliasName
            If annoLayerPropsColl IsNot Nothing Then layer.AnnotationProperties = annoLayerPropsColl
            If graphicsLayerScale IsNot Nothing AndAlso graphicsLayerScale.ReferenceScale > 0 Then layer.ReferenceScale = graphicsLayerScale.ReferenceScale
            Return layer
        End Function
    End Class

    ''' <summary>Describes an annotation feature class (required fields, shape field) for creating one.</summary>
    Public Class AnnotationFeatureClassDescription
        Implements IFeatureClassDescription, IObjectClassDescription

        ''' <summary>The fields every annotation class has: the text, its symbol and placement, and the polygon around it.</summary>
        Public ReadOnly Property RequiredFields() As IFields Implements IObjectClassDescription.RequiredFields
            Get
                ' This list is shorter than the geodatabase's annotation schema. That schema also
                ' has fields such as FontLeading, WordSpacing, CharacterWidth, CharacterSpacing,
                ' FlipAngle and Override, so code that looks those up gets -1 from FindField here.
                Dim f As New FieldsClass
                f.AddField(NewField("OBJECTID", esriFieldType.esriFieldTypeOID))
                Dim shape As FieldClass = NewField("SHAPE", esriFieldType.esriFieldTypeGeometry)
                Dim gd As New GeometryDefClass
                gd.GeometryType = esriGeometryType.esriGeometryPolygon
                shape.GeometryDef = gd
                f.AddField(shape)
                f.AddField(NewField("FeatureID", esriFieldType.esriFieldTypeInteger))
                f.AddField(NewField("ZOrder", esriFieldType.esriFieldTypeInteger))
                f.AddField(NewField("AnnotationClassID", esriFieldType.esriFieldTypeInteger))
                f.AddField(NewField("Element", esriFieldType.esriFieldTypeBlob))
                f.AddField(NewField("SymbolID", esriFieldType.esriFieldTypeInteger))
                f.AddField(NewField("Status", esriFieldType.esriFieldTypeSmallInteger))
                f.AddField(NewField("TextString", esriFieldType.esriFieldTypeString, 255))
                f.AddField(NewField("FontName", esriFieldType.esriFieldTypeString, 255))
                f.AddField(NewField("FontSize", esriFieldType.esriFieldTypeDouble))
                f.AddField(NewField("Bold", esriFieldType.esriFieldTypeSmallInteger))
                f.AddField(NewField("Italic", esriFieldType.esriFieldTypeSmallInteger))
                f.AddField(NewField("Underline", esriFieldType.esriFieldTypeSmallInteger))
                f.AddField(NewField("VerticalAlignment", esriFieldType.esriFieldTypeSmallInteger))
                f.AddField(NewField("HorizontalAlignment", esriFieldType.esriFieldTypeSmallInteger))
                f.AddField(NewField("XOffset", esriFieldType.esriFieldTypeDouble))
                f.AddField(NewField("YOffset", esriFieldType.esriFieldTypeDouble))
                f.AddField(NewField("Angle", esriFieldType.esriFieldTypeDouble))
                Return f
            End Get
        End Property

        Public ReadOnly Property ShapeFieldName() As String Implements IFeatureClassDescription.ShapeFieldName
            Get
                Return "SHAPE"
            End Get
        End Property

        Private Shared Function NewField(ByVal name As String, ByVal type As esriFieldType, Optional ByVal length As Integer = 0) As FieldClass
            Dim f As New FieldClass
            f.Name = name
            f.Type = type
            If length > 0 Then f.Length = length
            If type = esriFieldType.esriFieldTypeOID Then f.IsNullable = False
            Return f
        End Function
    End Class

    ' ==== elements ====

    Public Interface IElement
        Property Geometry() As IGeometry
    End Interface

    Public Interface ITextElement
        Property Text() As String
        Property Symbol() As ITextSymbol
    End Interface

    Public Interface ILineElement
        Property Symbol() As ILineSymbol
    End Interface

    Public Interface IGroupElement
        Sub AddElement(ByVal Element As IElement)
        ReadOnly Property ElementCount() As Integer
        ReadOnly Property Element(ByVal Index As Integer) As IElement
    End Interface

    Public Interface IPictureElement
        Sub ImportPictureFromFile(ByVal Path As String)
        Property MaintainAspectRatio() As Boolean
        Property SavePictureInDocument() As Boolean
    End Interface

    Public Interface IPictureElement3
        Inherits IPictureElement
    End Interface

    Public Interface ISymbolCollectionElement
        WriteOnly Property SharedSymbol(ByVal Index As Integer) As ISymbol
    End Interface

    Public Interface IElementCollection
        Sub Add(ByVal Element As IElement, Optional ByVal data As Object = Nothing)
        Sub Clear()
    End Interface

    Public Class TextElement
        Implements IElement, ITextElement, ISymbolCollectionElement, ITransform2D

        Friend ReadOnly SharedSymbols As New Dictionary(Of Integer, ISymbol)

        Public Property Geometry As IGeometry Implements IElement.Geometry
        Public Property Text As String = "" Implements ITextElement.Text
        Public Property Symbol As ITextSymbol = New TextSymbol Implements ITextElement.Symbol

        Public WriteOnly Property SharedSymbol(ByVal Index As Integer) As ISymbol Implements ISymbolCollectionElement.SharedSymbol
            Set(ByVal value As ISymbol)
                SharedSymbols(Index) = value
            End Set
        End Property

        ''' <summary>The rotation given to the element, in degrees (what an annotation feature stores).</summary>
        Friend Property Angle As Double

        ' -- ITransform2D --
        Public Sub Move(ByVal dx As Double, ByVal dy As Double) Implements ITransform2D.Move
            If Geometry IsNot Nothing Then CType(Geometry, ITransform2D).Move(dx, dy)
        End Sub

        ''' <summary>Turns the anchor about Origin and the text by the same angle (radians, counter-clockwise).</summary>
        Public Sub Rotate(ByVal Origin As IPoint, ByVal rotationAngle As Double) Implements ITransform2D.Rotate
            If Geometry IsNot Nothing Then
                ' The element turns its own copy, not the caller's geometry.
                Dim turned As IGeometry = CType(CType(Geometry, IClone).Clone(), IGeometry)
                CType(turned, ITransform2D).Rotate(Origin, rotationAngle)
                Geometry = turned
            End If
            Dim degrees As Double = rotationAngle * 180.0 / Math.PI
            Symbol.Angle = Symbol.Angle + degrees
            Angle = Angle + degrees
        End Sub
    End Class

    Public Class LineElement
        Implements IElement, ILineElement

        Public Property Geometry As IGeometry Implements IElement.Geometry
        Public Property Symbol As ILineSymbol = New SimpleLineSymbol Implements ILineElement.Symbol
    End Class

    Public Class GroupElement
        Implements IElement, IGroupElement

        Private ReadOnly mElements As New List(Of IElement)

        Public Property Geometry As IGeometry Implements IElement.Geometry

        Public Sub AddElement(ByVal Element As IElement) Implements IGroupElement.AddElement
            If Element Is Nothing Then Throw New ArgumentNullException("Element")
            mElements.Add(Element)
        End Sub

        Public ReadOnly Property ElementCount() As Integer Implements IGroupElement.ElementCount
            Get
                Return mElements.Count
            End Get
        End Property

        Public ReadOnly Property Element(ByVal Index As Integer) As IElement Implements IGroupElement.Element
            Get
                Return mElements(Index)
            End Get
        End Property
    End Class

    Public Class EmfPictureElement
        Implements IElement, IPictureElement3

        Private mPath As String

        Public Property Geometry As IGeometry Implements IElement.Geometry

        Public Sub ImportPictureFromFile(ByVal Path As String) Implements IPictureElement.ImportPictureFromFile
            ' This only checks that the file exists and keeps its path; the picture itself is
            ' never read. ArcObjects loads the picture into the element.
            If Not System.IO.File.Exists(Path) Then Throw New System.IO.FileNotFoundException("Picture file not found.", Path)
            mPath = Path
        End Sub

        Public Property MaintainAspectRatio As Boolean Implements IPictureElement.MaintainAspectRatio
        Public Property SavePictureInDocument As Boolean Implements IPictureElement.SavePictureInDocument
    End Class

    Public Class ElementCollection
        Implements IElementCollection

        Friend ReadOnly Elements As New List(Of IElement)

        Public Sub Add(ByVal Element As IElement, Optional ByVal data As Object = Nothing) Implements IElementCollection.Add
            Elements.Add(Element)
        End Sub

        Public Sub Clear() Implements IElementCollection.Clear
            Elements.Clear()
        End Sub
    End Class

    ' ==== graphics containers ====

    Public Interface IGraphicsContainer
        Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer)
        Sub DeleteElement(ByVal Element As IElement)
        Function FindFrame(ByVal frameObject As Object) As Object
        Sub Reset()
        Function [Next]() As IElement
    End Interface

    Public Interface IGraphicsContainerSelect
        Sub UnselectAllElements()
    End Interface

    ''' <summary>Elements in drawing order, enumerated with Reset and Next.</summary>
    Public Class CompositeGraphicsLayer
        Implements IGraphicsLayer, IGraphicsContainer

        Private ReadOnly mElements As New List(Of IElement)
        Private mIndex As Integer
        Private mDisplay As IScreenDisplay

        Public Sub Activate(ByVal Display As IScreenDisplay) Implements IGraphicsLayer.Activate
            mDisplay = Display
        End Sub

        Public Sub Deactivate() Implements IGraphicsLayer.Deactivate
            mDisplay = Nothing
        End Sub

        Public Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer) Implements IGraphicsContainer.AddElement
            If Element Is Nothing Then Throw New ArgumentNullException("Element")
            mElements.Add(Element)
        End Sub

        Public Sub DeleteElement(ByVal Element As IElement) Implements IGraphicsContainer.DeleteElement
            mElements.Remove(Element)
        End Sub

        ''' <summary>The map frame element that shows the given map.</summary>
        Public Function FindFrame(ByVal frameObject As Object) As Object Implements IGraphicsContainer.FindFrame
            For Each e As IElement In mElements
                Dim frame As IMapFrame = TryCast(e, IMapFrame)
                If frame IsNot Nothing AndAlso frame.Map Is frameObject Then Return frame
            Next
            Return Nothing
        End Function

        Public Sub Reset() Implements IGraphicsContainer.Reset
            mIndex = 0
        End Sub

        Public Function [Next]() As IElement Implements IGraphicsContainer.Next
            If mIndex >= mElements.Count Then Return Nothing
            mIndex += 1
            Return mElements(mIndex - 1)
        End Function

        Friend ReadOnly Property Elements() As List(Of IElement)
            Get
                Return mElements
            End Get
        End Property
    End Class

    ' ==== page layout, map frames and surrounds ====

    Public Interface IPageLayout
        Sub ReplaceMaps(ByVal Maps As IMaps)
    End Interface

    Public Interface IMapFrame
        Property Map() As IMap
        Function CreateSurroundFrame(ByVal CLSID As IUID, ByVal optionalStyle As IMapSurround) As IMapSurroundFrame
    End Interface

    Public Interface IMapSurround
        Property Map() As IMap
    End Interface

    Public Interface IMapSurroundFrame
        Property MapFrame() As IMapFrame
        Property MapSurround() As IMapSurround
    End Interface

    Public Interface INorthArrow
        Inherits IMapSurround
        Property CalibrationAngle() As Double
        Property Size() As Double
        Sub QueryBounds(ByVal Display As IDisplay, ByVal oldBounds As IEnvelope, ByVal newBounds As IEnvelope)
    End Interface

    Public Class PageLayoutClass
        Implements IPageLayout, IActiveView, IActiveViewEvents_Event, IGraphicsContainer, IGraphicsContainerSelect

        Private ReadOnly mGraphics As New CompositeGraphicsLayer
        Private ReadOnly mScreenDisplay As New ScreenDisplay
        Private ReadOnly mSelected As New List(Of IElement)
        Private mFocusMap As IMap

        Public Event ItemAdded As IActiveViewEvents_ItemAddedEventHandler Implements IActiveViewEvents_Event.ItemAdded
        Public Event ItemDeleted As IActiveViewEvents_ItemDeletedEventHandler Implements IActiveViewEvents_Event.ItemDeleted
        Public Event FocusMapChanged As IActiveViewEvents_FocusMapChangedEventHandler Implements IActiveViewEvents_Event.FocusMapChanged
        Public Event ContentsChangedEvent As IActiveViewEvents_ContentsChangedEventHandler Implements IActiveViewEvents_Event.ContentsChanged
        Public Event ContentsCleared As IActiveViewEvents_ContentsClearedEventHandler Implements IActiveViewEvents_Event.ContentsCleared
        Public Event SelectionChanged As IActiveViewEvents_SelectionChangedEventHandler Implements IActiveViewEvents_Event.SelectionChanged
        Public Event ViewRefreshed As IActiveViewEvents_ViewRefreshedEventHandler Implements IActiveViewEvents_Event.ViewRefreshed

        Private Function MapFrames() As List(Of IMapFrame)
            Dim frames As New List(Of IMapFrame)
            For Each e As IElement In mGraphics.Elements
                If TypeOf e Is IMapFrame Then frames.Add(CType(e, IMapFrame))
            Next
            Return frames
        End Function

        ''' <summary>The map frames, in order, take the given maps.</summary>
        Public Sub ReplaceMaps(ByVal Maps As IMaps) Implements IPageLayout.ReplaceMaps
            Dim frames As List(Of IMapFrame) = MapFrames()
            For i As Integer = 0 To Math.Min(frames.Count, Maps.Count) - 1
                frames(i).Map = Maps(i)
            Next
            mFocusMap = Nothing
            RaiseEvent FocusMapChanged()
        End Sub

        ''' <summary>The map set as focus, else the map of the first map frame.</summary>
        Public Property FocusMap() As IMap Implements IActiveView.FocusMap
            Get
                If mFocusMap IsNot Nothing Then Return mFocusMap
                Dim frames As List(Of IMapFrame) = MapFrames()
                If frames.Count = 0 Then Return Nothing
                Return frames(0).Map
            End Get
            Set(ByVal value As IMap)
                mFocusMap = value
                RaiseEvent FocusMapChanged()
            End Set
        End Property

        Public ReadOnly Property ScreenDisplay() As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Return mScreenDisplay
            End Get
        End Property

        Public Sub ContentsChanged() Implements IActiveView.ContentsChanged
            RaiseEvent ContentsChangedEvent()
        End Sub

        Public Sub PartialRefresh(ByVal phase As esriViewDrawPhase, ByVal Data As Object, ByVal envelope As IEnvelope) Implements IActiveView.PartialRefresh
            RaiseEvent ViewRefreshed(Me, phase, Data, envelope)
        End Sub

        Public Sub Refresh() Implements IActiveView.Refresh
            RaiseEvent ViewRefreshed(Me, CType(63, esriViewDrawPhase), Nothing, Nothing)
        End Sub

        Public Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer) Implements IGraphicsContainer.AddElement
            mGraphics.AddElement(Element, zorder)
            RaiseEvent ItemAdded(Element)
        End Sub

        Public Sub DeleteElement(ByVal Element As IElement) Implements IGraphicsContainer.DeleteElement
            If mGraphics.Elements.Contains(Element) Then
                mGraphics.DeleteElement(Element)
                mSelected.Remove(Element)
                RaiseEvent ItemDeleted(Element)
            End If
        End Sub

        Public Function FindFrame(ByVal frameObject As Object) As Object Implements IGraphicsContainer.FindFrame
            Return mGraphics.FindFrame(frameObject)
        End Function

        Public Sub Reset() Implements IGraphicsContainer.Reset
            mGraphics.Reset()
        End Sub

        Public Function [Next]() As IElement Implements IGraphicsContainer.Next
            Return mGraphics.Next()
        End Function

        Public Sub UnselectAllElements() Implements IGraphicsContainerSelect.UnselectAllElements
            mSelected.Clear()
        End Sub
    End Class

    Public Class PageLayout
        Inherits PageLayoutClass
    End Class

    Public Class MapFrame
        Implements IElement, IMapFrame

        Public Property Geometry As IGeometry Implements IElement.Geometry
        Public Property Map As IMap Implements IMapFrame.Map

        ''' <summary>A new frame for the surround, tied to this frame's map.</summary>
        ''' <summary>
        ''' A new frame for the surround, tied to this frame's map; its geometry is a square the
        ''' size of the surround (points to page inches) at the centre of this frame.
        ''' </summary>
        Public Function CreateSurroundFrame(ByVal CLSID As IUID, ByVal optionalStyle As IMapSurround) As IMapSurroundFrame Implements IMapFrame.CreateSurroundFrame
            Dim surround As IMapSurround = optionalStyle
            If surround Is Nothing Then
                Dim id As String = If(CLSID Is Nothing, "", CStr(CLSID.Value))
                ' When no style is given, only the marker north arrow's id is understood here, and
                ' any other id throws. ArcObjects creates a frame for any map surround class id,
                ' such as a legend or a scale bar.
                If Not String.Equals(id, "esriCarto.MarkerNorthArrow", StringComparison.OrdinalIgnoreCase) Then
                    Throw New ArgumentException("No map surround for " & id)
                End If
                surround = New MarkerNorthArrow
            End If
            surround.Map = Map
            Dim frame As New MapSurroundFrame
            frame.MapFrame = Me
            frame.MapSurround = surround
            Dim side As Double = 1.0
            If TypeOf surround Is INorthArrow Then side = CType(surround, INorthArrow).Size / 72.0
            Dim cx As Double = 0, cy As Double = 0
            If Geometry IsNot Nothing AndAlso Not Double.IsNaN(Geometry.Envelope.XMin) Then
                Dim e As IEnvelope = Geometry.Envelope
                cx = e.XMin + e.Width / 2
                cy = e.YMin + e.Height / 2
            End If
            Dim box As IEnvelope = New Envelope
            box.PutCoords(cx - side / 2, cy - side / 2, cx + side / 2, cy + side / 2)
            frame.Geometry = box
            Return frame
        End Function
    End Class

    Public Class MapSurroundFrame
        Implements IElement, IMapSurroundFrame

        Public Property Geometry As IGeometry Implements IElement.Geometry
        Public Property MapFrame As IMapFrame Implements IMapSurroundFrame.MapFrame
        Public Property MapSurround As IMapSurround Implements IMapSurroundFrame.MapSurround
    End Class

    Public Class MarkerNorthArrow
        Implements INorthArrow

        Public Property Map As IMap Implements IMapSurround.Map
        Public Property CalibrationAngle As Double Implements INorthArrow.CalibrationAngle
        Public Property Size As Double = 48 Implements INorthArrow.Size

        ''' <summary>The arrow's box: a square of Size points (in page inches) centred where oldBounds is centred.</summary>
        Public Sub QueryBounds(ByVal Display As IDisplay, ByVal oldBounds As IEnvelope, ByVal newBounds As IEnvelope) Implements INorthArrow.QueryBounds
            If newBounds Is Nothing Then Throw New ArgumentNullException("newBounds")
            ' Display is ignored and the box is always a square. With the default Size of 48 it is
            ' 48 / 72 ≈ 0.667 inch on a side. ArcObjects measures the arrow's marker symbol on the
            ' display, so its bounds follow the symbol's real shape.
            Dim side As Double = Size / 72.0
            Dim cx As Double = 0, cy As Double = 0
            If oldBounds IsNot Nothing AndAlso Not Double.IsNaN(oldBounds.XMin) Then
                cx = oldBounds.XMin + oldBounds.Width / 2
                cy = oldBounds.YMin + oldBounds.Height / 2
            End If
            newBounds.PutCoords(cx - side / 2, cy - side / 2, cx + side / 2, cy + side / 2)
        End Sub
    End Class

End Namespace
