' Stand-in for the host's object library: ESRI.ArcGIS.ArcMapUI (the map application and its
' document, the document events, the map-document catalog item), written from the add-in's callers.
' The application and document objects themselves are made by the host stand-in program.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display

Namespace ESRI.ArcGIS.ArcMapUI

    Public Interface IMxApplication
        ReadOnly Property Display() As IScreenDisplay
    End Interface

    Public Interface IMxDocument
        ReadOnly Property ActivatedView() As IActiveView
        Property ActiveView() As IActiveView
        Property FocusMap() As IMap
        ReadOnly Property Maps() As IMaps
        Property PageLayout() As IPageLayout
        Property DefaultTextFont() As stdole.IFontDisp
        ReadOnly Property StyleGallery() As IStyleGallery
        Sub UpdateContents()
    End Interface

    Public Delegate Sub IDocumentEvents_NewDocumentEventHandler()
    Public Delegate Sub IDocumentEvents_OpenDocumentEventHandler()
    Public Delegate Sub IDocumentEvents_CloseDocumentEventHandler()
    Public Delegate Sub IDocumentEvents_ActiveViewChangedEventHandler()
    Public Delegate Sub IDocumentEvents_MapsChangedEventHandler()

    Public Interface IDocumentEvents_Event
        Event NewDocument As IDocumentEvents_NewDocumentEventHandler
        Event OpenDocument As IDocumentEvents_OpenDocumentEventHandler
        Event CloseDocument As IDocumentEvents_CloseDocumentEventHandler
        Event ActiveViewChanged As IDocumentEvents_ActiveViewChangedEventHandler
        Event MapsChanged As IDocumentEvents_MapsChangedEventHandler
    End Interface

    Public Interface IGxMapPageLayout
        ReadOnly Property PageLayout() As IPageLayout
    End Interface

End Namespace
