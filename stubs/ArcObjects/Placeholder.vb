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
