Imports System.Reflection
Imports System.Windows.Forms
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The measures job (clsAutoUpdatePoints, clsAutoUpdateLines, clsAutoUpdatePolygons) on features of
''' a class in UTM zone 13N (NAD 1983, factory code 26913).
''' </summary>
Public Class MeasuresTests

    <Fact>
    Public Sub FeaturesInUtmGetLatLonFeetMetresAcresHectares()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "MeasuresTests_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim factory As IWorkspaceFactory = New AccessWorkspaceFactory()
        factory.Create(dir, "measures.mdb", Nothing, 0)
        Dim ws = factory.OpenFromFile(IO.Path.Combine(dir, "measures.mdb"), 0)
        Dim utm13 As ISpatialReference = New SpatialReferenceEnvironment().CreateProjectedCoordinateSystem(26913)
        Dim pointClass = NewClass(ws, "Pts", esriGeometryType.esriGeometryPoint, utm13)
        Dim lineClass = NewClass(ws, "Lines", esriGeometryType.esriGeometryPolyline, utm13)
        Dim polyClass = NewClass(ws, "Polys", esriGeometryType.esriGeometryPolygon, utm13)
        CType(ws, IWorkspaceEdit).StartEditing(False)

        ' On zone 13's central meridian (105 W) the easting is 500000 m; the northing of 40 N is 4427757.22 m.
        Dim points = Measure("clsAutoUpdatePoints", NewFeature(pointClass, XY(500000, 4427757.22)))
        Assert.Equal(500000, CDbl(Prop(points, "ProjectedX")), 6)
        Assert.Equal(40.0, CDbl(Prop(points, "Latitude")), 6)
        Assert.Equal(-105.0, CDbl(Prop(points, "Longitude")), 6)

        ' A 1000 m x 1000 m square there. UTM shrinks ground distances by 0.9996 on the central
        ' meridian, so on the ground each side is 1000 / 0.9996 = 1000.40 m = 3282.15 ft, and the
        ' area 1000800.5 m2 = 100.08 ha = 247.36 acres (the class divides by 4046 m2 an acre).
        Dim corners = {XY(500000, 4427000), XY(500000, 4428000), XY(501000, 4428000), XY(501000, 4427000)}
        Dim square As ISegmentCollection = New PolygonClass()
        For i = 0 To 3
            square.AddSegment(Segment(corners(i), corners((i + 1) Mod 4)))
        Next
        Dim line As ISegmentCollection = New PolylineClass()
        line.AddSegment(Segment(corners(0), corners(1)))
        Dim lines = Measure("clsAutoUpdateLines", NewFeature(lineClass, line))
        Assert.Equal(1000.4, CDbl(Prop(lines, "LengthMeters")), 2)
        Assert.Equal(3282.15, CDbl(Prop(lines, "LengthFeet")), 2)

        Dim polygons = Measure("clsAutoUpdatePolygons", NewFeature(polyClass, square))
        Assert.Equal(100.08, CDbl(Prop(polygons, "AreaHectares")), 2)
        Assert.Equal(247.36, CDbl(Prop(polygons, "AreaAcres")), 2)
        Assert.Equal(4001.6, CDbl(Prop(polygons, "PerimeterMeters")), 1)
    End Sub

    Private Shared Function XY(ByVal x As Double, ByVal y As Double) As IPoint
        Dim p As IPoint = New PointClass()
        p.PutCoords(x, y)
        Return p
    End Function

    Private Shared Function Segment(ByVal a As IPoint, ByVal b As IPoint) As ISegment
        Dim l As ILine = New LineClass()
        l.PutCoords(a, b)
        Return l
    End Function

    Private Shared Function NewClass(ByVal ws As IWorkspace, ByVal name As String, ByVal kind As esriGeometryType, ByVal sr As ISpatialReference) As IFeatureClass
        Dim fields As IFieldsEdit = New FieldsClass()
        Dim oid As IFieldEdit = New FieldClass()
        oid.Name = "OBJECTID"
        oid.Type = esriFieldType.esriFieldTypeOID
        fields.AddField(oid)
        Dim def As IGeometryDefEdit = New GeometryDefClass()
        def.GeometryType = kind
        def.SpatialReference = sr
        Dim shape As IFieldEdit = New FieldClass()
        shape.Name = "SHAPE"
        shape.Type = esriFieldType.esriFieldTypeGeometry
        shape.GeometryDef = def
        fields.AddField(shape)
        Return CObj(ws).CreateFeatureClass(name, fields, Nothing, Nothing, esriFeatureType.esriFTSimple, "SHAPE", "")
    End Function

    Private Shared Function NewFeature(ByVal fc As IFeatureClass, ByVal shape As IGeometry) As IFeature
        shape.SpatialReference = CType(fc, IGeoDataset).SpatialReference
        Dim f = fc.CreateFeature()
        f.Shape = shape
        Return f
    End Function

    ''' <summary>Runs UpdateFeature of one of the job's classes (Friend in the add-in) on the feature.</summary>
    Private Shared Function Measure(ByVal className As String, ByVal feature As IFeature) As Object
        Dim t = GetType(Fimt.clsFIMTLatLonPointNET).Assembly.GetType("Fimt." & className, True)
        Dim measures = Activator.CreateInstance(t, True)
        ' Without a started add-in the polygon's fire class lookup finds no incident and shows its
        ' error in a message box: close it.
        Dim closer As New Timer() With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                        f.Close()
                                    Next
                                End Sub
        closer.Start()
        Try
            t.GetMethod("UpdateFeature", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(measures, {feature})
        Finally
            closer.Stop()
        End Try
        Return measures
    End Function

    Private Shared Function Prop(ByVal o As Object, ByVal name As String) As Object
        Return o.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(o)
    End Function

End Class
