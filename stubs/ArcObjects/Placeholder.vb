' Stand-in for the host's object library: types that no member of the add-in reaches yet.
Namespace ESRI.ArcGIS.Geometry
    Public Enum esriSRUnitType
        None0 = 0
    End Enum
    Public Enum esriSRGeoCS3Type
        None0 = 0
    End Enum
End Namespace

Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IFeature
    End Interface
    Public Interface IRow
    End Interface
    Public Interface IObject
    End Interface
    Public Interface IFeatureClass
    End Interface
    Public Interface ITable
    End Interface
    Public Interface IWorkspace
    End Interface
    Public Interface IFeatureWorkspace
    End Interface
    Public Interface ICodedValueDomain
    End Interface
    Public Interface IDomain
    End Interface
    Public Interface IEnumDomain
    End Interface
    Public Interface IWorkspaceDomains
    End Interface
    Public Interface ICursor
    End Interface
    Public Interface IFeatureCursor
    End Interface
    Public Interface IFields
    End Interface
    Public Interface IFieldsEdit
    End Interface
    Public Interface IField
    End Interface
    Public Interface IFieldEdit
    End Interface
    Public Interface IFieldEdit2
    End Interface
    Public Interface IGeometryDef
    End Interface
    Public Interface IGeometryDefEdit
    End Interface
    Public Interface IGeoDataset
    End Interface
    Public Interface IGeoDatasetSchemaEdit
    End Interface
    Public Interface IDataset
    End Interface
    Public Interface IEnumDataset
    End Interface
    Public Interface IDatasetName
    End Interface
    Public Interface IEnumDatasetName
    End Interface
    Public Interface IFeatureDataset
    End Interface
    Public Interface IFeatureClassName
    End Interface
    Public Interface IWorkspaceName
    End Interface
    Public Interface IWorkspaceFactory
    End Interface
    Public Interface IQueryFilter
    End Interface
    Public Interface ISpatialFilter
    End Interface
    Public Interface IRowSubtypes
    End Interface
    Public Interface ISubtypes
    End Interface
    Public Interface IRowBuffer
    End Interface
    Public Interface IFeatureBuffer
    End Interface
    Public Interface IEnumFeature
    End Interface
    Public Interface ISelectionSet
    End Interface
    Public Interface IFeatureChanges
    End Interface
    Public Interface ITableSort
    End Interface
    Public Interface IWorkspaceEdit
    End Interface
    Public Interface IFeatureClassLoad
    End Interface
    Public Interface ITransactions
    End Interface
    Public Interface IDatabaseCompact
    End Interface
    Public Interface ISchemaLock
    End Interface
    Public Interface IWorkspaceProperties
    End Interface
    Public Interface IWorkspaceProperty
    End Interface
    Public Interface IMetadata
    End Interface
    Public Interface IClassSchemaEdit
    End Interface
    Public Interface IModelInfo
    End Interface
    Public Interface IObjectClass
    End Interface
    Public Interface IObjectClassDescription
    End Interface
    Public Interface IFeatureClassDescription
    End Interface
    Public Interface IFieldChecker
    End Interface
    Public Interface IEnumIDs
    End Interface
    Public Interface IFeatureDataConverter
    End Interface
    Public Interface IEnumInvalidObject
    End Interface
    Public Interface IEnumFieldError
    End Interface
    Public Interface IAnnoClass
    End Interface
    Public Interface IMetadataEdit
    End Interface
    Public Class Workspace
    End Class
    Public Class Feature
    End Class
    Public Class Fields
    End Class
    Public Class FieldsClass
    End Class
    Public Class Field
    End Class
    Public Class FieldClass
    End Class
    Public Class GeometryDef
    End Class
    Public Class GeometryDefClass
    End Class
    Public Class FeatureClassName
    End Class
    Public Class WorkspaceName
    End Class
    Public Class QueryFilter
    End Class
    Public Class QueryFilterClass
    End Class
    Public Class SpatialFilter
    End Class
    Public Class SpatialFilterClass
    End Class
    Public Class TableSort
    End Class
    Public Class TableSortClass
    End Class
    Public Class FieldChecker
    End Class
    Public Class FeatureDataConverter
    End Class
    Public Class FeatureDataConverterClass
    End Class
    Public Class CodedValueDomain
    End Class
    Public Class CodedValueDomainClass
    End Class
    Public Class FeatureClass
    End Class
    Public Enum esriFieldType
        None0 = 0
    End Enum
    Public Enum esriFeatureType
        None0 = 0
    End Enum
    Public Enum esriDatasetType
        None0 = 0
    End Enum
    Public Enum esriSpatialRelEnum
        None0 = 0
    End Enum
    Public Enum esriSearchOrder
        None0 = 0
    End Enum
    Public Enum esriSchemaLock
        None0 = 0
    End Enum
    Public Enum esriWorkspacePropertyGroupType
        None0 = 0
    End Enum
    Public Enum esriMetadataSyncAction
        None0 = 0
    End Enum
End Namespace

Namespace ESRI.ArcGIS.DataSourcesGDB
    Public Class AccessWorkspaceFactory
    End Class
    Public Class FileGDBWorkspaceFactory
    End Class
End Namespace

Namespace ESRI.ArcGIS.DataSourcesFile
    Public Class ShapefileWorkspaceFactory
    End Class
End Namespace

Namespace ESRI.ArcGIS.GeoDatabaseDistributed
    Public Interface IGdbXmlExport
    End Interface
    Public Class GdbExporter
    End Class
    Public Class GdbExporterClass
    End Class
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
