' Stand-in for the host's object library: namespace ESRI.ArcGIS.DataSourcesFile.
' A shapefile workspace is a folder; its feature classes are the shapefiles in it (.shp/.shx/.dbf/.prj),
' read and written with NetTopologySuite.IO.Esri.Shapefile.
Imports System.Data
Imports System.IO
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Dbf
Imports NetTopologySuite.IO.Esri.Dbf.Fields

Namespace ESRI.ArcGIS.DataSourcesFile

    <System.Runtime.InteropServices.ProgId("esriDataSourcesFile.ShapefileWorkspaceFactory")>
    Public Class ShapefileWorkspaceFactory
        Inherits WorkspaceFactoryBase
        Friend Overrides ReadOnly Property Kind As GdbWorkspaceKind
            Get
                Return GdbWorkspaceKind.Shapefiles
            End Get
        End Property
        Friend Overrides ReadOnly Property ProgID As String
            Get
                Return "esriDataSourcesFile.ShapefileWorkspaceFactory"
            End Get
        End Property
        Protected Overrides ReadOnly Property Extension As String
            Get
                Return ""
            End Get
        End Property
        Public Overrides ReadOnly Property WorkspaceDescription(ByVal Plural As Boolean) As String
            Get
                Return "Shapefiles"
            End Get
        End Property
    End Class

    ' Shapefile <-> DataTable of the workspace's DataSet: OID column FID, shape column Shape.
    Friend Module ShapefileIO
        Public Const OIDField As String = "FID"
        Public Const ShapeField As String = "Shape"
        Private ReadOnly Parts() As String = {".shp", ".shx", ".dbf", ".prj", ".cpg"}

        Public Function ShapefilePath(ByVal folder As String, ByVal name As String) As String
            Return IO.Path.Combine(folder, name & ".shp")
        End Function

        ' Reads the shapefile into a new DataTable with the schema facts the workspace keeps.
        Public Function Read(ByVal file As String) As DataTable
            Dim dt As New DataTable(IO.Path.GetFileNameWithoutExtension(file))
            Dim gType As esriGeometryType
            Select Case Shapefile.GetShapeType(file)
                Case NetTopologySuite.IO.Esri.ShapeType.Point, ShapeType.PointM, ShapeType.PointZM : gType = esriGeometryType.esriGeometryPoint
                Case NetTopologySuite.IO.Esri.ShapeType.MultiPoint, ShapeType.MultiPointM, ShapeType.MultiPointZM : gType = esriGeometryType.esriGeometryMultipoint
                Case NetTopologySuite.IO.Esri.ShapeType.PolyLine, ShapeType.PolyLineM, ShapeType.PolyLineZM : gType = esriGeometryType.esriGeometryPolyline
                Case Else : gType = esriGeometryType.esriGeometryPolygon
            End Select
            dt.ExtendedProperties(GdbUtil.PropKind) = "FeatureClass"
            dt.ExtendedProperties(GdbUtil.PropFeatureType) = CStr(CInt(esriFeatureType.esriFTSimple))
            dt.ExtendedProperties(GdbUtil.PropShapeField) = ShapeField
            dt.ExtendedProperties(GdbUtil.PropOIDField) = OIDField
            dt.ExtendedProperties(GdbUtil.PropShapeType) = CStr(CInt(gType))
            dt.ExtendedProperties(GdbUtil.PropFeatureDataset) = ""
            dt.ExtendedProperties(GdbUtil.PropAlias) = dt.TableName
            Using reader = Shapefile.OpenRead(file)
                Dim sr As ISpatialReference = SpatialRefFromPrj(reader.Projection)
                dt.ExtendedProperties(GdbUtil.PropSpatialRef) = GdbUtil.SpatialRefToText(sr)
                GdbUtil.AddColumn(dt, New FieldClass With {.Name = OIDField, .Type = esriFieldType.esriFieldTypeOID, .Editable = False, .IsNullable = False})
                GdbUtil.AddColumn(dt, New FieldClass With {.Name = ShapeField, .Type = esriFieldType.esriFieldTypeGeometry})
                For i As Integer = 0 To reader.Fields.Count - 1
                    Dim f As DbfField = reader.Fields(i)
                    GdbUtil.AddColumn(dt, New FieldClass With {.Name = f.Name, .Type = FieldTypeOf(f), .Length = f.Length})
                Next
                Dim oid As Integer = 0
                While reader.Read()
                    Dim r As DataRow = dt.NewRow()
                    r(OIDField) = oid
                    oid += 1
                    If reader.Geometry IsNot Nothing AndAlso Not reader.Geometry.IsEmpty Then r(ShapeField) = GeometryOps.FromNts(reader.Geometry, gType, sr)
                    For i As Integer = 0 To reader.Fields.Count - 1
                        Dim v As Object = reader.Fields(i).Value
                        If v IsNot Nothing Then r(reader.Fields(i).Name) = Convert.ChangeType(v, dt.Columns(reader.Fields(i).Name).DataType, Globalization.CultureInfo.InvariantCulture)
                    Next
                    dt.Rows.Add(r)
                End While
            End Using
            dt.AcceptChanges()
            Return dt
        End Function

        Private Function FieldTypeOf(ByVal f As DbfField) As esriFieldType
            Select Case f.FieldType
                Case DbfType.Date : Return esriFieldType.esriFieldTypeDate
                Case DbfType.Float : Return esriFieldType.esriFieldTypeDouble
                Case DbfType.Numeric
                    If f.NumericScale > 0 OrElse f.Length > 10 Then Return esriFieldType.esriFieldTypeDouble
                    If f.Length <= 5 Then Return esriFieldType.esriFieldTypeSmallInteger
                    Return esriFieldType.esriFieldTypeInteger
                Case Else : Return esriFieldType.esriFieldTypeString
            End Select
        End Function

        ' The name cut to 10 characters; where another field has that name, its end becomes _1, _2, ...
        Private Function DbfName(ByVal c As DataColumn) As String
            If c.ColumnName.Length <= 10 Then Return c.ColumnName
            Dim name As String = c.ColumnName.Substring(0, 10)
            Dim n As Integer = 0
            While c.Table.Columns.Contains(name)
                n += 1
                name = c.ColumnName.Substring(0, 9 - CStr(n).Length) & "_" & n
            End While
            Return name
        End Function

        ' Writes the table as <folder>\<table name>.shp/.shx/.dbf (+ .prj when the system is known).
        Public Sub Write(ByVal t As FeatureClass, ByVal folder As String)
            Dim dt As DataTable = t.Data
            Dim st As NetTopologySuite.IO.Esri.ShapeType
            Select Case t.ShapeType
                Case esriGeometryType.esriGeometryPoint : st = NetTopologySuite.IO.Esri.ShapeType.Point
                Case esriGeometryType.esriGeometryMultipoint : st = NetTopologySuite.IO.Esri.ShapeType.MultiPoint
                Case esriGeometryType.esriGeometryPolyline : st = NetTopologySuite.IO.Esri.ShapeType.PolyLine
                Case Else : st = NetTopologySuite.IO.Esri.ShapeType.Polygon
            End Select
            Dim cols As New List(Of DataColumn)
            Dim fields As New List(Of DbfField)
            For Each c As DataColumn In dt.Columns
                Dim f As FieldClass = GdbUtil.FieldFromColumn(c, Nothing)
                ' dBASE names hold 10 characters: the class's field takes the name the file gets.
                If f.Type <> esriFieldType.esriFieldTypeOID AndAlso f.Type <> esriFieldType.esriFieldTypeGeometry Then c.ColumnName = DbfName(c)
                Dim df As DbfField
                Select Case f.Type
                    Case esriFieldType.esriFieldTypeOID, esriFieldType.esriFieldTypeGeometry, esriFieldType.esriFieldTypeBlob : Continue For
                    Case esriFieldType.esriFieldTypeSmallInteger : df = New DbfNumericInt32Field(c.ColumnName, 5)
                    Case esriFieldType.esriFieldTypeInteger : df = New DbfNumericInt32Field(c.ColumnName, 10)
                    Case esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble : df = New DbfNumericDoubleField(c.ColumnName, 19, 11)
                    Case esriFieldType.esriFieldTypeDate : df = New DbfDateField(c.ColumnName)
                    Case Else : df = New DbfCharacterField(c.ColumnName, Math.Max(1, Math.Min(254, f.Length)))
                End Select
                cols.Add(c)
                fields.Add(df)
            Next
            Dim options As New Shapefiles.Writers.ShapefileWriterOptions(st, fields.ToArray())
            Dim sr As SpatialReferenceBase = TryCast(t.SpatialReference, SpatialReferenceBase)
            Dim wkt As String = If(sr Is Nothing, Nothing, sr.ToWkt())
            If wkt IsNot Nothing Then options.Projection = wkt
            Remove(folder, dt.TableName)
            Dim shapeIdx As Integer = dt.Columns.IndexOf(t.ShapeFieldName)
            Using writer = Shapefile.OpenWrite(ShapefilePath(folder, dt.TableName), options)
                For Each r As DataRow In dt.Rows
                    If r.RowState = DataRowState.Deleted Then Continue For
                    Dim g As IGeometry = If(shapeIdx >= 0, TryCast(r(shapeIdx), IGeometry), Nothing)
                    writer.Geometry = If(g Is Nothing, Nothing, GeometryOps.ToNts(g))
                    For i As Integer = 0 To cols.Count - 1
                        Dim v As Object = r(cols(i))
                        writer.Fields(i).Value = If(TypeOf v Is DBNull, If(TypeOf fields(i) Is DbfCharacterField, "", Nothing), ToDbfValue(v, fields(i)))
                    Next
                    writer.Write()
                Next
            End Using
        End Sub

        Private Function ToDbfValue(ByVal v As Object, ByVal f As DbfField) As Object
            If TypeOf f Is DbfNumericInt32Field Then Return CInt(v)
            If TypeOf f Is DbfNumericDoubleField Then Return CDbl(v)
            If TypeOf f Is DbfDateField Then Return CDate(v)
            Return CStr(v)
        End Function

        Public Sub Remove(ByVal folder As String, ByVal name As String)
            For Each ext As String In Parts
                Dim p As String = IO.Path.Combine(folder, name & ext)
                If File.Exists(p) Then
                    File.SetAttributes(p, FileAttributes.Normal)
                    File.Delete(p)
                End If
            Next
        End Sub

        Public Sub Rename(ByVal folder As String, ByVal oldName As String, ByVal newName As String)
            Remove(folder, newName)
            For Each ext As String In Parts
                Dim p As String = IO.Path.Combine(folder, oldName & ext)
                If File.Exists(p) Then File.Move(p, IO.Path.Combine(folder, newName & ext))
            Next
        End Sub

        ' The .prj text back to a system the stand-in knows (UTM zones and the three geographic ones), by name.
        Private Function SpatialRefFromPrj(ByVal prj As String) As ISpatialReference
            ' ArcObjects reads any ESRI projection text in a .prj and gives an unknown coordinate
            ' system when there is none; this stub recognises only WGS 1984, NAD 1983 and NAD 1927
            ' UTM zones and those three geographic systems by name, returns Nothing for a missing
            ' or empty .prj, and returns an unknown coordinate system for every other text.
            If String.IsNullOrEmpty(prj) Then Return Nothing
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(prj, "^\s*PROJCS\[""(WGS_1984|NAD_1983|NAD_1927)_UTM_Zone_(\d+)([NS])""")
            If m.Success Then
                Dim zone As Integer = CInt(m.Groups(2).Value)
                Select Case m.Groups(1).Value
                    ' The zone number is added to a fixed base, so "WGS_1984_UTM_Zone_33N" gives
                    ' 32633 and "WGS_1984_UTM_Zone_33S" gives 32733.
                    Case "WGS_1984" : Return SpatialReferences.Projected(If(m.Groups(3).Value = "S", 32700, 32600) + zone)
                    Case "NAD_1983" : Return SpatialReferences.Projected(26900 + zone)
                    Case Else : Return SpatialReferences.Projected(26700 + zone)
                End Select
            End If
            m = Text.RegularExpressions.Regex.Match(prj, "^\s*GEOGCS\[""(GCS_WGS_1984|GCS_North_American_1983|GCS_North_American_1927)""")
            If m.Success Then
                Select Case m.Groups(1).Value
                    Case "GCS_WGS_1984" : Return SpatialReferences.Geographic(4326)
                    Case "GCS_North_American_1983" : Return SpatialReferences.Geographic(4269)
                    Case Else : Return SpatialReferences.Geographic(4267)
                End Select
            End If
            Return New UnknownCoordinateSystemClass()
        End Function
    End Module

End Namespace
