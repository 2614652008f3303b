' Stand-in for the host program: the map document (IMxDocument, IDocument, IDocumentDirty,
' IDocumentDatasets and the document events): one map, a page layout, the active view, the
' command bars, and the events raised when what they name happens.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase

Public Class MxDocument
    Implements IMxDocument, IDocument, IDocumentDirty, IDocumentDatasets, IDocumentEvents_Event

    Private ReadOnly m_app As MxApplication
    Private ReadOnly m_commandBars As New CommandBars()
    Private m_focusMap As IMap
    Private m_maps As Maps
    Private m_pageLayout As IPageLayout
    Private m_activeView As IActiveView
    Private m_font As stdole.IFontDisp = New stdole.StdFont()
    Private ReadOnly m_styleGallery As New StyleGalleryClass()

    Public Event NewDocument As IDocumentEvents_NewDocumentEventHandler Implements IDocumentEvents_Event.NewDocument
    Public Event OpenDocument As IDocumentEvents_OpenDocumentEventHandler Implements IDocumentEvents_Event.OpenDocument
    Public Event CloseDocument As IDocumentEvents_CloseDocumentEventHandler Implements IDocumentEvents_Event.CloseDocument
    Public Event ActiveViewChanged As IDocumentEvents_ActiveViewChangedEventHandler Implements IDocumentEvents_Event.ActiveViewChanged
    Public Event MapsChanged As IDocumentEvents_MapsChangedEventHandler Implements IDocumentEvents_Event.MapsChanged

    Public Sub New(ByVal application As MxApplication)
        m_app = application
        Title = "Untitled"
        m_commandBars.Add(New CommandItem(application, SaveDocumentCommand.ID, New SaveDocumentCommand(application)))
        m_commandBars.Add(New CommandItem(application, SketchTool.ID, New SketchTool(application)))
        m_commandBars.Add(New CommandItem(application, SelectFeaturesTool.ID, New SelectFeaturesTool(application)))
        m_commandBars.Add(New CommandItem(application, FullExtentCommand.ID, New FullExtentCommand(application)))
        Contents(NewPage())
    End Sub

    ' One map and a letter page whose one map frame shows it.
    Private Shared Function NewPage() As IPageLayout
        Dim layout As New PageLayout()
        Dim frameShape As New ESRI.ArcGIS.Geometry.EnvelopeClass()
        frameShape.PutCoords(0.5, 0.5, 8.0, 10.5)
        layout.AddElement(New MapFrame With {.Map = New Map(), .Geometry = frameShape}, 0)
        Return layout
    End Function

    ' The page and the maps its frames show; the first map is the focus map, shown in data view.
    Private Sub Contents(ByVal layout As IPageLayout)
        m_maps = New Maps()
        Dim elements As ESRI.ArcGIS.Carto.IGraphicsContainer = CType(layout, ESRI.ArcGIS.Carto.IGraphicsContainer)
        elements.Reset()
        Dim element As ESRI.ArcGIS.Carto.IElement = elements.Next()
        Do While element IsNot Nothing
            If TypeOf element Is IMapFrame Then m_maps.Add(CType(element, IMapFrame).Map)
            element = elements.Next()
        Loop
        m_pageLayout = layout
        m_focusMap = m_maps(0)
        m_activeView = CType(m_focusMap, IActiveView)
    End Sub

    ''' <summary>File, New: the document closes and starts again empty; raises NewDocument.</summary>
    Public Sub CreateNew()
        RaiseEvent CloseDocument()
        Contents(NewPage())
        Title = "Untitled"
        Dirty = False
        RaiseEvent ActiveViewChanged()
        RaiseEvent NewDocument()
        m_app.RefreshWindow()
    End Sub

    ''' <summary>
    ''' File, Open: the document closes and takes the page and maps of a plain .mxd read by the
    ''' stand-in's reader (GxMap); raises OpenDocument.
    ''' </summary>
    Public Sub Open(ByVal path As String)
        Dim layout As IPageLayout = New ESRI.ArcGIS.Catalog.GxMap With {.Path = path}.PageLayout
        RaiseEvent CloseDocument()
        Contents(layout)
        Title = IO.Path.GetFileName(path)
        Dirty = False
        RaiseEvent ActiveViewChanged()
        RaiseEvent OpenDocument()
        m_app.RefreshWindow()
    End Sub

    ''' <summary>
    ''' Insert, Data Frame: a new empty map in a new frame of the page becomes the focus map;
    ''' raises MapsChanged.
    ''' </summary>
    Public Sub InsertDataFrame()
        Dim frameShape As New ESRI.ArcGIS.Geometry.EnvelopeClass()
        frameShape.PutCoords(1.0, 1.0, 4.0, 4.0)
        Dim map As New Map() With {.Name = "New Data Frame"}
        CType(m_pageLayout, ESRI.ArcGIS.Carto.IGraphicsContainer).AddElement(New MapFrame With {.Map = map, .Geometry = frameShape}, 0)
        m_maps.Add(map)
        RaiseEvent MapsChanged()
        FocusMap = map
        m_app.RefreshWindow()
    End Sub

    Public Property Title() As String Implements IDocument.Title

    ''' <summary>True once SetDirty was called, until the document is saved.</summary>
    Public Property Dirty() As Boolean

    Public ReadOnly Property CommandBars() As ICommandBars Implements IDocument.CommandBars
        Get
            Return m_commandBars
        End Get
    End Property

    Public ReadOnly Property HostCommandBars() As CommandBars
        Get
            Return m_commandBars
        End Get
    End Property

    Public Sub SetDirty() Implements IDocumentDirty.SetDirty
        Dirty = True
    End Sub

    ' ---------------------------------------------------------------- maps and views

    Public Property FocusMap() As IMap Implements IMxDocument.FocusMap
        Get
            Return m_focusMap
        End Get
        Set(ByVal value As IMap)
            If value Is m_focusMap Then Exit Property
            Dim wasData As Boolean = m_activeView Is m_focusMap
            m_focusMap = value
            If wasData Then ActiveView = CType(value, IActiveView)
            If TypeOf m_pageLayout Is IActiveView Then CType(m_pageLayout, IActiveView).FocusMap = value
        End Set
    End Property

    Public ReadOnly Property Maps() As IMaps Implements IMxDocument.Maps
        Get
            Return m_maps
        End Get
    End Property

    Public Property PageLayout() As IPageLayout Implements IMxDocument.PageLayout
        Get
            Return m_pageLayout
        End Get
        Set(ByVal value As IPageLayout)
            Dim wasLayout As Boolean = m_activeView IsNot Nothing AndAlso m_activeView Is m_pageLayout
            m_pageLayout = value
            If wasLayout Then ActiveView = CType(value, IActiveView)
        End Set
    End Property

    ''' <summary>The focus map in data view, the page layout in layout view.</summary>
    Public Property ActiveView() As IActiveView Implements IMxDocument.ActiveView
        Get
            Return m_activeView
        End Get
        Set(ByVal value As IActiveView)
            If value Is m_activeView Then Exit Property
            m_activeView = value
            RaiseEvent ActiveViewChanged()
            m_app.RefreshWindow()
        End Set
    End Property

    Public ReadOnly Property ActivatedView() As IActiveView Implements IMxDocument.ActivatedView
        Get
            Return m_activeView
        End Get
    End Property

    Public ReadOnly Property IsLayoutView() As Boolean
        Get
            Return m_activeView IsNot Nothing AndAlso m_activeView Is m_pageLayout
        End Get
    End Property

    Public Property DefaultTextFont() As stdole.IFontDisp Implements IMxDocument.DefaultTextFont
        Get
            Return m_font
        End Get
        Set(ByVal value As stdole.IFontDisp)
            m_font = value
        End Set
    End Property

    Public ReadOnly Property StyleGallery() As IStyleGallery Implements IMxDocument.StyleGallery
        Get
            Return m_styleGallery
        End Get
    End Property

    Public Sub UpdateContents() Implements IMxDocument.UpdateContents
        m_app.RefreshWindow()
    End Sub

    ''' <summary>The datasets of the document's layers.</summary>
    Public ReadOnly Property Datasets() As IEnumDataset Implements IDocumentDatasets.Datasets
        Get
            Dim found As New List(Of IDataset)
            For i As Integer = 0 To m_maps.Count - 1
                Dim layers As IEnumLayer = m_maps(i).Layers(Nothing, True)
                Dim layer As ILayer = layers.Next()
                Do While layer IsNot Nothing
                    Dim fl As IFeatureLayer = TryCast(layer, IFeatureLayer)
                    If fl IsNot Nothing AndAlso TypeOf fl.FeatureClass Is IDataset Then found.Add(CType(fl.FeatureClass, IDataset))
                    layer = layers.Next()
                Loop
                Dim tables As IStandaloneTableCollection = TryCast(m_maps(i), IStandaloneTableCollection)
                If tables IsNot Nothing Then
                    For t As Integer = 0 To tables.StandaloneTableCount - 1
                        If TypeOf tables.StandaloneTable(t).Table Is IDataset Then found.Add(CType(tables.StandaloneTable(t).Table, IDataset))
                    Next
                End If
            Next
            Return New EnumDataset(found)
        End Get
    End Property

    ''' <summary>Raises NewDocument, as the host does once a new document is made.</summary>
    Public Sub RaiseNewDocument()
        RaiseEvent NewDocument()
    End Sub

End Class
