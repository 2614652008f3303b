' Stand-in for the host's object library: types that no member of the add-in reaches yet.
Namespace ESRI.ArcGIS.Geometry
    Public Enum esriSRUnitType
        None0 = 0
    End Enum
    Public Enum esriSRGeoCS3Type
        None0 = 0
    End Enum
End Namespace

Namespace ESRI.ArcGIS.Carto
    Public Interface IMap
    End Interface
    Public Interface IActiveView
    End Interface
    Public Interface IGraphicsContainer
    End Interface
    Public Interface IGraphicsContainerSelect
    End Interface
    Public Interface IElement
    End Interface
    Public Interface ITextElement
    End Interface
    Public Interface ILineElement
    End Interface
    Public Interface IGroupElement
    End Interface
    Public Interface IPictureElement3
    End Interface
    Public Interface IPictureElement
    End Interface
    Public Interface IElementCollection
    End Interface
    Public Interface IFeatureLayer
    End Interface
    Public Interface IGeoFeatureLayer
    End Interface
    Public Interface IGroupLayer
    End Interface
    Public Interface ILayer
    End Interface
    Public Interface IEnumLayer
    End Interface
    Public Interface ICompositeLayer2
    End Interface
    Public Interface ICompositeLayer
    End Interface
    Public Interface IFeatureSelection
    End Interface
    Public Interface ISelection
    End Interface
    Public Interface ISelectionEvents
    End Interface
    Public Interface IStandaloneTable
    End Interface
    Public Interface IStandaloneTableCollection
    End Interface
    Public Interface IUniqueValueRenderer
    End Interface
    Public Interface IClassBreaksRenderer
    End Interface
    Public Interface ISimpleRenderer
    End Interface
    Public Interface IFeatureRenderer
    End Interface
    Public Interface ILegendInfo
    End Interface
    Public Interface ILegendGroup
    End Interface
    Public Interface IAnnotateLayerProperties
    End Interface
    Public Interface IAnnotateLayerPropertiesCollection
    End Interface
    Public Interface ILabelEngineLayerProperties
    End Interface
    Public Interface IOverposterProperties
    End Interface
    Public Interface IAnnotationLayer
    End Interface
    Public Interface IAnnotationLayerFactory
    End Interface
    Public Interface IFDOGraphicsLayerFactory
    End Interface
    Public Interface IGraphicsLayer
    End Interface
    Public Interface IGraphicsLayerScale
    End Interface
    Public Interface IAnnotationClassExtension
    End Interface
    Public Interface ISymbolCollectionElement
    End Interface
    Public Interface ISymbolLevels
    End Interface
    Public Interface IDataLayer
    End Interface
    Public Interface IPageLayout
    End Interface
    Public Interface IMapFrame
    End Interface
    Public Interface IMapSurround
    End Interface
    Public Interface IMapSurroundFrame
    End Interface
    Public Interface INorthArrow
    End Interface
    Public Interface IMaps
    End Interface
    Public Interface IMapLevel
    End Interface
    Public Interface ITableHistogram
    End Interface
    Public Interface IHistogram
    End Interface
    Public Interface IClassBreaksUIProperties
    End Interface
    Public Interface IActiveViewEvents_Event
    End Interface
    Public Interface IFrameElement
    End Interface
    Public Interface IElementProperties
    End Interface
    Public Class TextElement
    End Class
    Public Class LineElement
    End Class
    Public Class GroupElement
    End Class
    Public Class EmfPictureElement
    End Class
    Public Class ElementCollection
    End Class
    Public Class FeatureLayer
    End Class
    Public Class FeatureLayerClass
    End Class
    Public Class GroupLayer
    End Class
    Public Class StandaloneTable
    End Class
    Public Class ClassBreaksRenderer
    End Class
    Public Class LegendGroup
    End Class
    Public Class AnnotateLayerPropertiesCollection
    End Class
    Public Class LabelEngineLayerProperties
    End Class
    Public Class BasicOverposterProperties
    End Class
    Public Class FDOGraphicsLayerFactory
    End Class
    Public Class GraphicsLayerScale
    End Class
    Public Class TableHistogram
    End Class
    Public Class TableHistogramClass
    End Class
    Public Class AnnotationFeatureClassDescription
    End Class
    Public Class SimpleRenderer
    End Class
    Public Class UniqueValueRenderer
    End Class
    Public Enum esriViewDrawPhase
        None0 = 0
    End Enum
    Public Enum esriTextHorizontalAlignment
        None0 = 0
    End Enum
    Public Enum esriTextVerticalAlignment
        None0 = 0
    End Enum
End Namespace

Namespace ESRI.ArcGIS.Display
    Public Interface ISymbol
    End Interface
    Public Interface ITextSymbol
    End Interface
    Public Interface IFormattedTextSymbol
    End Interface
    Public Interface ISimpleTextSymbol
    End Interface
    Public Interface ILineSymbol
    End Interface
    Public Interface ISimpleLineSymbol
    End Interface
    Public Interface ISimpleFillSymbol
    End Interface
    Public Interface IFillSymbol
    End Interface
    Public Interface IMarkerSymbol
    End Interface
    Public Interface IColor
    End Interface
    Public Interface IRgbColor
    End Interface
    Public Interface IColorRamp
    End Interface
    Public Interface IMultiPartColorRamp
    End Interface
    Public Interface IEnumColors
    End Interface
    Public Interface IStyleGallery
    End Interface
    Public Interface IStyleGalleryItem
    End Interface
    Public Interface IEnumStyleGalleryItem
    End Interface
    Public Interface IStyleGalleryStorage
    End Interface
    Public Interface IScreenDisplay
    End Interface
    Public Interface IDisplay
    End Interface
    Public Interface INewLineFeedback
    End Interface
    Public Interface INewPolygonFeedback
    End Interface
    Public Interface ISymbolCollection
    End Interface
    Public Interface ISymbolCollection2
    End Interface
    Public Interface ISymbolIdentifier2
    End Interface
    Public Interface ILineProperties
    End Interface
    Public Interface ITemplate
    End Interface
    Public Interface IDisplayTransformation
    End Interface
    Public Interface IDisplayFeedback
    End Interface
    Public Class TextSymbol
    End Class
    Public Class SimpleLineSymbol
    End Class
    Public Class SimpleFillSymbol
    End Class
    Public Class RgbColor
    End Class
    Public Class RgbColorClass
    End Class
    Public Class NewLineFeedback
    End Class
    Public Class NewLineFeedbackClass
    End Class
    Public Class NewPolygonFeedback
    End Class
    Public Class SymbolCollection
    End Class
    Public Enum esriSimpleLineStyle
        None0 = 0
    End Enum
End Namespace
