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
    Private m_pageLayout As IPageLayout
    Private m_activeView As IActiveView
    Private m_font As stdole.IFontDisp = New stdole.StdFont()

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
            m_focusMap = value
        End Set
    End Property

    Public ReadOnly Property Maps() As IMaps Implements IMxDocument.Maps
        Get
            Throw New NotImplementedException("Maps: written once the map stand-in lands.")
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
            Throw New NotImplementedException("StyleGallery: written once the display stand-in lands.")
        End Get
    End Property

    Public Sub UpdateContents() Implements IMxDocument.UpdateContents
        m_app.RefreshWindow()
    End Sub

    ''' <summary>The datasets of the document's layers.</summary>
    Public ReadOnly Property Datasets() As IEnumDataset Implements IDocumentDatasets.Datasets
        Get
            Throw New NotImplementedException("Datasets: written once the map stand-in lands.")
        End Get
    End Property

    ''' <summary>Raises NewDocument, as the host does once a new document is made.</summary>
    Public Sub RaiseNewDocument()
        RaiseEvent NewDocument()
    End Sub

End Class
