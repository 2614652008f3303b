Namespace ESRI.ArcGIS.esriSystem
    Public Interface IClone
    End Interface
    Public Interface ISet
    End Interface
    Public Interface IUID
    End Interface
    Public Interface IPropertySet
    End Interface
    Public Interface IPropertySet2
    End Interface
    Public Interface IStatusBar
    End Interface
    Public Interface IStepProgressor
    End Interface
    Public Interface IAnimationProgressor
    End Interface
    Public Interface ITrackCancel
    End Interface
    Public Interface IProgressDialogFactory
    End Interface
    Public Interface IProgressDialog2
    End Interface
    Public Interface IXmlPropertySet
    End Interface
    Public Interface IName
    End Interface
    Public Interface IExtension
    End Interface
    Public Interface IZipArchive
    End Interface
    Public Interface IArray
    End Interface
    Public Interface IVariantArray
    End Interface
    Public Class [Set]
    End Class
    Public Class SetClass
    End Class
    Public Class UID
    End Class
    Public Class UIDClass
    End Class
    Public Class PropertySet
    End Class
    Public Class PropertySetClass
    End Class
    Public Class CancelTracker
    End Class
    Public Class ProgressDialogFactory
    End Class
    Public Class ZipArchive
    End Class
    Public Enum esriExtensionState
        None0 = 0
    End Enum
    Public Enum esriProgressAnimationTypes
        None0 = 0
    End Enum
    Public Enum esriUnits
        None0 = 0
    End Enum
    Public Enum esriXmlSetPropertyAction
        None0 = 0
    End Enum
    Public Enum esriXmlPropertyType
        None0 = 0
    End Enum
    Public Enum esriJobStatus
        None0 = 0
    End Enum
End Namespace

Namespace ESRI.ArcGIS.Geometry
    Public Interface IPoint
    End Interface
    Public Interface IGeometry
    End Interface
    Public Interface IGeometry2
    End Interface
    Public Interface IPolyline
    End Interface
    Public Interface IPolygon
    End Interface
    Public Interface IPolycurve
    End Interface
    Public Interface ICurve
    End Interface
    Public Interface IArea
    End Interface
    Public Interface IEnvelope
    End Interface
    Public Interface IRing
    End Interface
    Public Interface ISegment
    End Interface
    Public Interface ILine
    End Interface
    Public Interface ISegmentCollection
    End Interface
    Public Interface IGeometryCollection
    End Interface
    Public Interface IPointCollection
    End Interface
    Public Interface ITopologicalOperator
    End Interface
    Public Interface ITopologicalOperator3
    End Interface
    Public Interface ITopologicalOperator5
    End Interface
    Public Interface IRelationalOperator
    End Interface
    Public Interface IProximityOperator
    End Interface
    Public Interface ITransform2D
    End Interface
    Public Interface IConstructLine
    End Interface
    Public Interface ISpatialReference
    End Interface
    Public Interface ISpatialReference2
    End Interface
    Public Interface ISpatialReference3
    End Interface
    Public Interface IGeographicCoordinateSystem
    End Interface
    Public Interface IGeographicCoordinateSystem2
    End Interface
    Public Interface IProjectedCoordinateSystem
    End Interface
    Public Interface IProjectedCoordinateSystem2
    End Interface
    Public Interface IProjectedCoordinateSystem4
    End Interface
    Public Interface IProjectedCoordinateSystemEdit
    End Interface
    Public Interface IUnknownCoordinateSystem
    End Interface
    Public Interface ISpatialReferenceFactory
    End Interface
    Public Interface ISpatialReferenceFactory2
    End Interface
    Public Interface ISpatialReferenceResolution
    End Interface
    Public Interface ISpatialReferenceTolerance
    End Interface
    Public Interface IControlPrecision2
    End Interface
    Public Interface ISpatialReferenceInfo
    End Interface
    Public Interface IDatum
    End Interface
    Public Interface ILinearUnit
    End Interface
    Public Interface IProjectionGEN
    End Interface
    Public Interface IGeoTransformation
    End Interface
    Public Interface IGeocentricTranslation
    End Interface
    Public Interface IGeometryFactory
    End Interface
    Public Interface IConversionMGRS
    End Interface
    Public Interface IEnumGeometry
    End Interface
    Public Interface IPath
    End Interface
    Public Interface IProjection
    End Interface
    Public Interface ISpheroid
    End Interface
    Public Interface IParameter
    End Interface
    Public Class Point
    End Class
    Public Class PointClass
    End Class
    Public Class Polyline
    End Class
    Public Class PolylineClass
    End Class
    Public Class Polygon
    End Class
    Public Class PolygonClass
    End Class
    Public Class Envelope
    End Class
    Public Class EnvelopeClass
    End Class
    Public Class Line
    End Class
    Public Class LineClass
    End Class
    Public Class UnknownCoordinateSystemClass
    End Class
    Public Class SpatialReferenceEnvironment
    End Class
    Public Class SpatialReferenceEnvironmentClass
    End Class
    Public Class GeometryEnvironment
    End Class
    Public Class ProjectedCoordinateSystem
    End Class
    Public Class ProjectedCoordinateSystemClass
    End Class
    Public Class Ring
    End Class
    Public Class Path
    End Class
    Public Class GeometryBag
    End Class
    Public Enum esriMGRSModeEnum
        None0 = 0
    End Enum
    Public Enum esriGeometryType
        None0 = 0
    End Enum
    Public Enum esriGeometryDimension
        None0 = 0
    End Enum
    Public Enum esriGeometryHitPartType
        None0 = 0
    End Enum
    Public Enum esriSegmentExtension
        None0 = 0
    End Enum
    Public Enum esriTransformDirection
        None0 = 0
    End Enum
    Public Enum esriSRGeoCSType
        None0 = 0
    End Enum
    Public Enum esriSRProjCSType
        None0 = 0
    End Enum
    Public Enum esriSRGeoTransformationType
        None0 = 0
    End Enum
    Public Enum esriSRProjectionType
        None0 = 0
    End Enum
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

Namespace ESRI.ArcGIS.Framework
    Public Interface IApplication
    End Interface
    Public Interface IDocument
    End Interface
    Public Interface IDocumentDirty
    End Interface
    Public Interface ICommandBars
    End Interface
    Public Interface ICommandBar
    End Interface
    Public Interface ICommandItem
    End Interface
    Public Interface IMouseCursor
    End Interface
    Public Class MouseCursor
    End Class
    Public Class MouseCursorClass
    End Class
End Namespace

Namespace ESRI.ArcGIS.ArcMapUI
    Public Interface IMxApplication
    End Interface
    Public Interface IMxDocument
    End Interface
    Public Interface IDocumentEvents_Event
    End Interface
    Public Interface IGxMapPageLayout
    End Interface
End Namespace

Namespace ESRI.ArcGIS.Editor
    Public Interface IEditor
    End Interface
    Public Interface IEditSketch
    End Interface
    Public Interface IEditLayers
    End Interface
    Public Interface ISnapEnvironment
    End Interface
    Public Interface ISnapAgent
    End Interface
    Public Interface IFeatureSnapAgent
    End Interface
    Public Interface ISnappingWindow
    End Interface
    Public Class FeatureSnap
    End Class
    Public Class FeatureSnapClass
    End Class
    Public Enum esriEditState
        None0 = 0
    End Enum
End Namespace

Namespace ESRI.ArcGIS.Catalog
    Public Interface IGxObject
    End Interface
    Public Interface IEnumGxObject
    End Interface
    Public Interface IGxFile
    End Interface
    Public Interface IGxLayer
    End Interface
    Public Interface IGxObjectFilter
    End Interface
    Public Interface IGxObjectFilterCollection
    End Interface
    Public Class GxLayer
    End Class
    Public Class GxMap
    End Class
End Namespace

Namespace ESRI.ArcGIS.CatalogUI
    Public Interface IGxDialog
    End Interface
    Public Interface IDocumentDatasets
    End Interface
    Public Interface ISpatialReferenceDialog2
    End Interface
    Public Class GxDialog
    End Class
    Public Class GxDialogClass
    End Class
    Public Class GxFilterBasicTypes
    End Class
    Public Class GxFilterBasicTypesClass
    End Class
    Public Class GxFilterPersonalGeodatabases
    End Class
    Public Class GxFilterFeatureClasses
    End Class
    Public Class SpatialReferenceDialog
    End Class
End Namespace

Namespace ESRI.ArcGIS.Geoprocessor
    Public Class Geoprocessor
    End Class
End Namespace

Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGeoProcessorResult
    End Interface
    Public Interface IGPValue
    End Interface
End Namespace

Namespace ESRI.ArcGIS.DataManagementTools
    Public Class AddField
    End Class
    Public Class CalculateField
    End Class
    Public Class Statistics
    End Class
End Namespace

Namespace ESRI.ArcGIS.AnalysisTools
    Public Class Clip
    End Class
End Namespace

Namespace ESRI.ArcGIS.ADF
End Namespace

Namespace ESRI.ArcGIS.ADF.BaseClasses
End Namespace

Namespace ESRI.ArcGIS.ADF.CATIDs
    Public Class MxCommands
    End Class
End Namespace

Namespace ESRI.ArcGIS.Desktop.AddIns
End Namespace

Namespace ESRI.ArcGIS.SystemUI
End Namespace

Namespace stdole
    Public Interface IFontDisp
    End Interface
    Public Interface IPictureDisp
    End Interface
End Namespace
