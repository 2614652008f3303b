''' <summary>
''' Describes one incident: its identity, contact details, comments, magnetic declination, country
''' and default coordinate format, plus its workspace and spatial reference. Feature layers are
''' looked up by FIMTLayers value through the default indexed property, alongside dictionaries of
''' layer info and fields. toolGetLatLon reads CoordinateFormat as the starting display format.
''' </summary>
Public Interface IIncidentInfo

  Property IncidentName() As String

  Property IncidentNumber() As String

  Property IncidentUnitId() As String

  Property IncidentAgency() As String

  Property IncidentContact() As String

  Property IncidentPhone() As String

  Property IncidentEmail() As String

  Property IncidentComments() As String

  Property MagneticDeclination() As Double

  Property IncidentCountry() As String

  Property CoordinateFormat() As modExtensionNETGlobals.FIMTCoordinateFormat

  Default Property IncidentLayer(ByVal elayer As modExtensionNETGlobals.FIMTLayers) As ESRI.ArcGIS.Carto.IFeatureLayer

  Property IncidentWrkspcType() As String

  Property IncidentWorkspace() As ESRI.ArcGIS.Geodatabase.IWorkspace

  Property IncidentSpatialRef() As ESRI.ArcGIS.Geometry.ISpatialReference

  Property LayerDict() As Generic.Dictionary(Of String, clsFIMTLayerInfo)

  Property FieldDict() As Specialized.ListDictionary

End Interface
