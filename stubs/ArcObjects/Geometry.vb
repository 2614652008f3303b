' Stand-in for the host's object library: namespace ESRI.ArcGIS.Geometry.
' Geometries keep their vertices as coordinate lists and compute on NetTopologySuite;
' spatial references are described by factory code and project on ProjNET; MGRS/USNG on GeographicLib.NET.
Imports System.Collections.Generic
Imports System.Globalization
Imports ESRI.ArcGIS.esriSystem
Imports Nts = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geometry

#Region "Enums"
    ''' <summary>
    ''' Each geometry operator converts the vertices to a NetTopologySuite geometry through ToNts,
    ''' computes there, and turns the result back into a PolylineClass, PolygonClass,
    ''' MultipointClass, PointClass or GeometryBagClass through GeometryOps.FromNts, carrying the
    ''' caller's spatial reference object over unchanged. In-place edits such as Move, Rotate and
    ''' Project never rebuild the geometry; they pass a per-vertex function to MapCoords. Polygon
    ''' rings need no separate shell or hole flag, since PolygonOf treats clockwise rings as shells
    ''' and counter-clockwise rings as holes. For projection, every known coordinate system writes
    ''' itself out as well-known text, and SpatialReferences caches one ProjNET transformation per
    ''' pair of texts. Array arguments in the COM style are read and written through ElementAt and
    ''' SetElementAt, stepping from the first element passed by reference.
    ''' </summary>
    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryMultipoint = 2
        esriGeometryPolyline = 3
        esriGeometryPolygon = 4
        esriGeometryEnvelope = 5
        esriGeometryPath = 6
        esriGeometryRing = 11
        esriGeometryLine = 13
        esriGeometryBag = 17
    End Enum

    Public Enum esriShapeType
        esriShapePolyline = 3
    End Enum

    Public Enum esriGeometryDimension
        esriGeometry0Dimension = 1
        esriGeometry1Dimension = 2
        esriGeometry2Dimension = 4
    End Enum

    <Flags()>
    Public Enum esriGeometryHitPartType
        esriGeometryPartVertex = 1
        esriGeometryPartEndpoint = 32
    End Enum

    Public Enum esriSegmentExtension
        esriNoExtension = 0
    End Enum

    Public Enum esriTransformDirection
        esriTransformForward = 0
        esriTransformReverse = 1
    End Enum

    Public Enum esriMGRSModeEnum
        esriMGRSMode_New = 1
        esriMGRSMode_NewStyle = 1
        esriMGRSMode_Old = 2
        esriMGRSMode_OldStyle = 2
    End Enum

    Public Enum esriSRGeoCSType
        esriSRGeoCS_WGS1984 = 4326
        esriSRGeoCS_NAD1927 = 4267
    End Enum

    Public Enum esriSRProjCSType
        esriSRProjCS_NAD1983UTM_13N = 26913
    End Enum

    Public Enum esriSRGeoTransformationType
        esriSRGeoTransformation_NAD1927_To_WGS1984_4 = 1173
    End Enum

    Public Enum esriSRProjectionType
        esriSRProjection_Albers = 43007
    End Enum
#End Region

#Region "Geometry interfaces"
    Public Interface IGeometry
        ReadOnly Property GeometryType As esriGeometryType
        Property SpatialReference As ISpatialReference
        ReadOnly Property Envelope As IEnvelope
        Sub Project(ByVal newReferenceSystem As ISpatialReference)
        Sub SetEmpty()
    End Interface

    Public Interface IGeometry2
        Inherits IGeometry
        Sub ProjectEx(ByVal newReferenceSystem As ISpatialReference, ByVal direction As esriTransformDirection, ByVal transformation As IGeoTransformation, ByVal bAngularDensify As Boolean, ByVal maxSegmentLength As Double, ByVal maxDeviationAngle As Double)
    End Interface

    Public Interface IPoint
        Inherits IGeometry
        Property X As Double
        Property Y As Double
        Sub PutCoords(ByVal X As Double, ByVal Y As Double)
        Sub QueryCoords(ByRef X As Double, ByRef Y As Double)
    End Interface

    Public Interface IEnvelope
        Inherits IGeometry
        Property XMin As Double
        Property YMin As Double
        Property Width As Double
        Property Height As Double
        Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double)
        Sub CenterAt(ByVal p As IPoint)
    End Interface

    Public Interface IArea
        ReadOnly Property Area As Double
        ReadOnly Property Centroid As IPoint
    End Interface

    Public Interface ICurve
        Inherits IGeometry
        ReadOnly Property FromPoint As IPoint
        ReadOnly Property ToPoint As IPoint
        ReadOnly Property Length As Double
        Sub GetSubcurve(ByVal fromDistance As Double, ByVal toDistance As Double, ByVal asRatio As Boolean, ByRef outSubcurve As ICurve)
        Sub QueryPoint(ByVal extension As esriSegmentExtension, ByVal distanceAlongCurve As Double, ByVal asRatio As Boolean, ByVal outPoint As IPoint)
        Sub QueryPointAndDistance(ByVal extension As esriSegmentExtension, ByVal inPoint As IPoint, ByVal asRatio As Boolean, ByRef outPoint As IPoint, ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean)
        Sub QueryNormal(ByVal extension As esriSegmentExtension, ByVal distanceAlongCurve As Double, ByVal asRatio As Boolean, ByVal length As Double, ByVal normal As ILine)
        Sub ReverseOrientation()
    End Interface

    Public Interface ISegment
        Inherits ICurve
    End Interface

    Public Interface ILine
        Inherits ISegment
        ReadOnly Property Angle As Double
        Sub PutCoords(ByVal from As IPoint, ByVal [to] As IPoint)
    End Interface

    Public Interface IPath
        Inherits ICurve
    End Interface

    Public Interface IRing
        Inherits ICurve
        ReadOnly Property IsExterior As Boolean
    End Interface

    Public Interface IPolycurve
        Inherits ICurve
    End Interface

    Public Interface IPolyline
        Inherits IPolycurve
    End Interface

    Public Interface IPolygon
        Inherits IPolycurve
        Sub SimplifyPreserveFromTo()
    End Interface

    Public Interface IPointCollection
        ReadOnly Property PointCount As Integer
        ReadOnly Property Point(ByVal i As Integer) As IPoint
        Sub AddPointCollection(ByVal newPoints As IPointCollection)
    End Interface

    Public Interface ISegmentCollection
        ReadOnly Property SegmentCount As Integer
        Sub AddSegment(ByVal inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
        ' COM array idiom: callers pass the first element of an array ByRef.
        Sub AddSegments(ByVal count As Integer, ByRef newSegments As ISegment)
        Sub QuerySegments(ByVal index As Integer, ByVal count As Integer, ByRef segments As ISegment)
    End Interface

    Public Interface IGeometryCollection
        ReadOnly Property GeometryCount As Integer
        ReadOnly Property Geometry(ByVal index As Integer) As IGeometry
        Sub AddGeometries(ByVal count As Integer, ByRef newGeometries As IGeometry)
        Sub RemoveGeometries(ByVal index As Integer, ByVal count As Integer)
    End Interface

    Public Interface IEnumGeometry
        ReadOnly Property Count As Integer
        Function [Next]() As IGeometry
        Sub Reset()
    End Interface

    Public Interface ITopologicalOperator
        ReadOnly Property Boundary As IGeometry
        ReadOnly Property IsSimple As Boolean
        Sub Simplify()
        Sub Cut(ByVal cutter As IPolyline, ByRef leftGeom As IGeometry, ByRef rightGeom As IGeometry)
        Function Difference(ByVal other As IGeometry) As IGeometry
        Function Intersect(ByVal other As IGeometry, ByVal resultDimension As esriGeometryDimension) As IGeometry
        Function SymmetricDifference(ByVal other As IGeometry) As IGeometry
        Function Union(ByVal other As IGeometry) As IGeometry
    End Interface

    Public Interface ITopologicalOperator3
        Inherits ITopologicalOperator
        Property IsKnownSimple As Boolean
    End Interface

    Public Interface ITopologicalOperator5
        Inherits ITopologicalOperator3
    End Interface

    Public Interface IRelationalOperator
        Function Contains(ByVal other As IGeometry) As Boolean
        Function Touches(ByVal other As IGeometry) As Boolean
        Function Within(ByVal other As IGeometry) As Boolean
        Function Equals(ByVal other As IGeometry) As Boolean
    End Interface

    Public Interface IProximityOperator
        Function ReturnDistance(ByVal other As IGeometry) As Double
    End Interface

    Public Interface ITransform2D
        Sub Move(ByVal dx As Double, ByVal dy As Double)
        Sub Rotate(ByVal Origin As IPoint, ByVal rotationAngle As Double)
    End Interface

    Public Interface IConstructLine
        Sub ConstructAngleBisector(ByVal from As IPoint, ByVal through As IPoint, ByVal [to] As IPoint, ByVal length As Double, ByVal useAcuteAngle As Boolean)
    End Interface

    Public Interface IConversionMGRS
        Function CreateMGRS(ByVal precision As Integer, ByVal addSpaces As Boolean, ByVal mode As esriMGRSModeEnum) As String
    End Interface

    Public Interface IGeometryFactory
        Sub CreateEmptyGeometryByESRIType(ByVal shapeType As esriShapeType, ByRef outGeometry As IGeometry)
    End Interface
#End Region

#Region "Spatial reference interfaces"
    Public Interface ISpatialReferenceInfo
        ReadOnly Property Name As String
        ReadOnly Property FactoryCode As Integer
    End Interface

    Public Interface ISpatialReference
        Inherits ISpatialReferenceInfo
        Sub Changed()
    End Interface

    Public Interface ISpatialReference2
        Inherits ISpatialReference
    End Interface

    Public Interface ISpatialReference3
        Inherits ISpatialReference2
    End Interface

    Public Interface ISpatialReferenceResolution
        Sub ConstructFromHorizon()
        Sub SetDefaultXYResolution()
        Sub SetDefaultZResolution()
        Sub SetDefaultMResolution()
    End Interface

    Public Interface ISpatialReferenceTolerance
        Sub SetDefaultXYTolerance()
        Sub SetDefaultZTolerance()
        Sub SetDefaultMTolerance()
    End Interface

    Public Interface IControlPrecision2
        Property IsHighPrecision As Boolean
    End Interface

    Public Interface IUnit
        Inherits ISpatialReferenceInfo
    End Interface

    Public Interface ILinearUnit
        Inherits IUnit
        ReadOnly Property MetersPerUnit As Double
    End Interface

    Public Interface IAngularUnit
        Inherits IUnit
    End Interface

    Public Interface ISpheroid
        Inherits ISpatialReferenceInfo
    End Interface

    Public Interface IDatum
        Inherits ISpatialReferenceInfo
        ReadOnly Property Spheroid As ISpheroid
    End Interface

    Public Interface IPrimeMeridian
        Inherits ISpatialReferenceInfo
    End Interface

    Public Interface IProjection
        Inherits ISpatialReferenceInfo
    End Interface

    Public Interface IProjectionGEN
        Inherits IProjection
        Function GetDefaultParameters() As IParameter()
    End Interface

    Public Interface IParameter
        Inherits ISpatialReferenceInfo
        Property Value As Double
    End Interface

    Public Interface IGeoTransformation
        Inherits ISpatialReferenceInfo
    End Interface

    Public Interface IGeocentricTranslation
        Inherits IGeoTransformation
    End Interface

    Public Interface IGeographicCoordinateSystem
        Inherits ISpatialReference
        ReadOnly Property Datum As IDatum
        ReadOnly Property CoordinateUnit As IAngularUnit
        ReadOnly Property PrimeMeridian As IPrimeMeridian
    End Interface

    Public Interface IGeographicCoordinateSystem2
        Inherits IGeographicCoordinateSystem
    End Interface

    Public Interface IProjectedCoordinateSystem
        Inherits ISpatialReference
        ReadOnly Property CoordinateUnit As ILinearUnit
        ReadOnly Property GeographicCoordinateSystem As IGeographicCoordinateSystem
        ReadOnly Property Projection As IProjection
        ReadOnly Property FalseEasting As Double
        ReadOnly Property FalseNorthing As Double
        ReadOnly Property LatitudeOfOrigin As Double
        ReadOnly Property ScaleFactor As Double
        ReadOnly Property StandardParallel1 As Double
        ReadOnly Property StandardParallel2 As Double
        Function GetCentralLongitude() As Double
    End Interface

    Public Interface IProjectedCoordinateSystem2
        Inherits IProjectedCoordinateSystem
    End Interface

    Public Interface IProjectedCoordinateSystem4
        Inherits IProjectedCoordinateSystem2
    End Interface

    Public Interface IProjectedCoordinateSystemEdit
        Sub Define(ByVal Name As String, ByVal [Alias] As String, ByVal abbreviation As String, ByVal remarks As String, ByVal usage As String, ByVal GeographicCoordinateSystem As IGeographicCoordinateSystem, ByVal projectedUnit As ILinearUnit, ByVal Projection As IProjection, ByVal parameters As IParameter())
    End Interface

    Public Interface IUnknownCoordinateSystem
        Inherits ISpatialReference
    End Interface

    Public Interface ISpatialReferenceFactory
        Function CreateGeographicCoordinateSystem(ByVal gcsType As Integer) As IGeographicCoordinateSystem
        Function CreateProjectedCoordinateSystem(ByVal pcsType As Integer) As IProjectedCoordinateSystem
        Function CreateGeoTransformation(ByVal gtType As Integer) As IGeoTransformation
    End Interface

    Public Interface ISpatialReferenceFactory2
        Inherits ISpatialReferenceFactory
        Function CreateProjection(ByVal projectionType As Integer) As IProjection
        Function CreateUnit(ByVal unitType As Integer) As IUnit
    End Interface
#End Region

#Region "Geometry classes"
    ''' <summary>Common base of the stand-in geometries: operators on NetTopologySuite.</summary>
    Public MustInherit Class GeometryBase
        Implements IGeometry2, ITopologicalOperator5, IRelationalOperator, IProximityOperator, ITransform2D, IClone

        Private mSpatialReference As ISpatialReference
        Private mKnownSimple As Boolean

        Public MustOverride ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
        Public MustOverride Sub SetEmpty() Implements IGeometry.SetEmpty
        Friend MustOverride Function ToNts() As Nts.Geometry
        ''' <summary>Applies f to every vertex in place.</summary>
        Friend MustOverride Sub MapCoords(ByVal f As Func(Of Nts.Coordinate, Nts.Coordinate))

        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
            Get
                Return mSpatialReference
            End Get
            Set(ByVal value As ISpatialReference)
                mSpatialReference = value
            End Set
        End Property

        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Dim env As New EnvelopeClass()
                Dim e = ToNts().EnvelopeInternal
                If Not e.IsNull Then env.PutCoords(e.MinX, e.MinY, e.MaxX, e.MaxY)
                env.SpatialReference = mSpatialReference
                Return env
            End Get
        End Property

        Public Sub Project(ByVal newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            Dim f = SpatialReferences.Transformer(mSpatialReference, newReferenceSystem)
            If f Is Nothing AndAlso Not SpatialReferences.IsKnown(mSpatialReference) Then Return
            If f IsNot Nothing Then MapCoords(f)
            mSpatialReference = newReferenceSystem
        End Sub

        ''' <summary>
        ''' Only the target system is used here: the direction, the transformation object and the
        ''' densify settings are all ignored. ArcObjects, by contrast, applies the given geographic
        ''' transformation in the given direction and densifies segments when asked.
        ''' </summary>
        Public Sub ProjectEx(ByVal newReferenceSystem As ISpatialReference, ByVal direction As esriTransformDirection, ByVal transformation As IGeoTransformation, ByVal bAngularDensify As Boolean, ByVal maxSegmentLength As Double, ByVal maxDeviationAngle As Double) Implements IGeometry2.ProjectEx
            ' The datum shift of the transformation is part of the NAD 1927 description (TOWGS84), in both directions.
            Project(newReferenceSystem)
        End Sub

        ' IClone: a copy of the vertices that keeps the same spatial reference object.
        Public Function Clone() As IClone Implements IClone.Clone
            Dim c = CType(MemberwiseClone(), GeometryBase)
            c.CopyVertices()
            Return c
        End Function

        ''' <summary>Gives a memberwise copy its own vertex lists.</summary>
        Friend Overridable Sub CopyVertices()
        End Sub

        ''' <summary>Same kind of geometry, the same vertices in the same order, equal spatial references.</summary>
        Public Function IsEqual(ByVal other As IClone) As Boolean Implements IClone.IsEqual
            Dim g = TryCast(other, GeometryBase)
            If g Is Nothing OrElse g.GeometryType <> GeometryType Then Return False
            If Not SpatialReferences.AreEqual(mSpatialReference, g.SpatialReference) Then Return False
            Return ToNts().EqualsExact(g.ToNts())
        End Function

        ' ITopologicalOperator
        Public Overridable ReadOnly Property Boundary As IGeometry Implements ITopologicalOperator.Boundary
            Get
                Dim b = ToNts().Boundary
                Dim wanted = If(b.Dimension = Nts.Dimension.Curve, esriGeometryType.esriGeometryPolyline, esriGeometryType.esriGeometryMultipoint)
                Return GeometryOps.FromNts(b, wanted, mSpatialReference)
            End Get
        End Property

        Public Overridable ReadOnly Property IsSimple As Boolean Implements ITopologicalOperator.IsSimple
            Get
                Dim n = ToNts()
                Return n.IsValid AndAlso n.IsSimple
            End Get
        End Property

        Public Property IsKnownSimple As Boolean Implements ITopologicalOperator3.IsKnownSimple
            Get
                Return mKnownSimple
            End Get
            Set(ByVal value As Boolean)
                mKnownSimple = value
            End Set
        End Property

        ''' <summary>
        ''' For the classes that do not override this (points, multipoints, envelopes and bags),
        ''' only the known-simple flag is set and the vertices stay as they are. So a multipoint
        ''' keeps any duplicate points, which ArcObjects Simplify removes.
        ''' </summary>
        Public Overridable Sub Simplify() Implements ITopologicalOperator.Simplify
            mKnownSimple = True
        End Sub

        Public Overridable Sub Cut(ByVal cutter As IPolyline, ByRef leftGeom As IGeometry, ByRef rightGeom As IGeometry) Implements ITopologicalOperator.Cut
            Throw New InvalidOperationException("Only polylines and polygons can be cut, not " & GeometryType.ToString() & ".")
        End Sub

        Public Function Difference(ByVal other As IGeometry) As IGeometry Implements ITopologicalOperator.Difference
            Return GeometryOps.FromNts(ToNts().Difference(GeometryOps.ToNts(other)), GeometryType, mSpatialReference)
        End Function

        Public Function Intersect(ByVal other As IGeometry, ByVal resultDimension As esriGeometryDimension) As IGeometry Implements ITopologicalOperator.Intersect
            Dim wanted As esriGeometryType
            Select Case resultDimension
                Case esriGeometryDimension.esriGeometry0Dimension : wanted = esriGeometryType.esriGeometryMultipoint
                Case esriGeometryDimension.esriGeometry1Dimension : wanted = esriGeometryType.esriGeometryPolyline
                Case Else : wanted = esriGeometryType.esriGeometryPolygon
            End Select
            Return GeometryOps.FromNts(ToNts().Intersection(GeometryOps.ToNts(other)), wanted, mSpatialReference)
        End Function

        Public Function SymmetricDifference(ByVal other As IGeometry) As IGeometry Implements ITopologicalOperator.SymmetricDifference
            Return GeometryOps.FromNts(ToNts().SymmetricDifference(GeometryOps.ToNts(other)), GeometryType, mSpatialReference)
        End Function

        Public Function Union(ByVal other As IGeometry) As IGeometry Implements ITopologicalOperator.Union
            Return GeometryOps.FromNts(ToNts().Union(GeometryOps.ToNts(other)), GeometryType, mSpatialReference)
        End Function

        ' IRelationalOperator
        Public Function Contains(ByVal other As IGeometry) As Boolean Implements IRelationalOperator.Contains
            Return ToNts().Contains(GeometryOps.ToNts(other))
        End Function

        Public Function Touches(ByVal other As IGeometry) As Boolean Implements IRelationalOperator.Touches
            Return ToNts().Touches(GeometryOps.ToNts(other))
        End Function

        Public Function Within(ByVal other As IGeometry) As Boolean Implements IRelationalOperator.Within
            Return ToNts().Within(GeometryOps.ToNts(other))
        End Function

        Private Function RelationalEquals(ByVal other As IGeometry) As Boolean Implements IRelationalOperator.Equals
            If other Is Nothing Then Return False
            Dim a = ToNts(), b = GeometryOps.ToNts(other)
            If a.IsEmpty OrElse b.IsEmpty Then Return a.IsEmpty AndAlso b.IsEmpty
            Return a.EqualsTopologically(b)
        End Function

        ' IProximityOperator
        Public Function ReturnDistance(ByVal other As IGeometry) As Double Implements IProximityOperator.ReturnDistance
            Return ToNts().Distance(GeometryOps.ToNts(other))
        End Function

        ' ITransform2D
        Public Sub Move(ByVal dx As Double, ByVal dy As Double) Implements ITransform2D.Move
            MapCoords(Function(c) New Nts.Coordinate(c.X + dx, c.Y + dy))
        End Sub

        Public Sub Rotate(ByVal Origin As IPoint, ByVal rotationAngle As Double) Implements ITransform2D.Rotate
            Dim ox = Origin.X, oy = Origin.Y
            Dim cs = Math.Cos(rotationAngle), sn = Math.Sin(rotationAngle)
            MapCoords(Function(c) New Nts.Coordinate(ox + (c.X - ox) * cs - (c.Y - oy) * sn, oy + (c.X - ox) * sn + (c.Y - oy) * cs))
        End Sub
    End Class

    Public Class PointClass
        Inherits GeometryBase
        Implements IPoint, IConversionMGRS

        Private mX As Double = Double.NaN
        Private mY As Double = Double.NaN

        Public Sub New()
        End Sub

        Friend Sub New(ByVal x As Double, ByVal y As Double, ByVal sr As ISpatialReference)
            mX = x : mY = y
            SpatialReference = sr
        End Sub

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPoint
            End Get
        End Property

        Friend ReadOnly Property IsEmpty As Boolean
            Get
                Return Double.IsNaN(mX) OrElse Double.IsNaN(mY)
            End Get
        End Property

        Public Property X As Double Implements IPoint.X
            Get
                Return mX
            End Get
            Set(ByVal value As Double)
                mX = value
            End Set
        End Property

        Public Property Y As Double Implements IPoint.Y
            Get
                Return mY
            End Get
            Set(ByVal value As Double)
                mY = value
            End Set
        End Property

        Public Sub PutCoords(ByVal X As Double, ByVal Y As Double) Implements IPoint.PutCoords
            mX = X : mY = Y
        End Sub

        Public Sub QueryCoords(ByRef X As Double, ByRef Y As Double) Implements IPoint.QueryCoords
            X = mX : Y = mY
        End Sub

        Public Overrides Sub SetEmpty()
            mX = Double.NaN : mY = Double.NaN
        End Sub

        Friend Overrides Function ToNts() As Nts.Geometry
            If IsEmpty Then Return GeometryOps.Factory.CreatePoint()
            Return GeometryOps.Factory.CreatePoint(New Nts.Coordinate(mX, mY))
        End Function

        Friend Overrides Sub MapCoords(ByVal f As Func(Of Nts.Coordinate, Nts.Coordinate))
            If IsEmpty Then Return
            Dim c = f(New Nts.Coordinate(mX, mY))
            mX = c.X : mY = c.Y
        End Sub

        Public Overrides ReadOnly Property Boundary As IGeometry
            Get
                Return New MultipointClass() With {.SpatialReference = SpatialReference}
            End Get
        End Property

        Public Function CreateMGRS(ByVal precision As Integer, ByVal addSpaces As Boolean, ByVal mode As esriMGRSModeEnum) As String Implements IConversionMGRS.CreateMGRS
            Dim lon = mX, lat = mY
            If TypeOf SpatialReference Is IProjectedCoordinateSystem Then
                Dim p As New PointClass(mX, mY, SpatialReference)
                p.Project(CType(SpatialReference, IProjectedCoordinateSystem).GeographicCoordinateSystem)
                lon = p.X : lat = p.Y
            End If
            Dim utm = GeographicLib.UTMUPS.Forward(lat, lon, -1, True)
            Dim s As String = GeographicLib.Geocodes.MGRS.Forward(utm.Item1, utm.Item2, utm.Item3, utm.Item4, precision)
            ' s = zone digits + band letter + column letter + row letter + easting digits + northing digits
            Dim i = 0
            While i < s.Length AndAlso Char.IsDigit(s(i))
                i += 1
            End While
            Dim gzd = s.Substring(0, i + 1)
            Dim square = s.Substring(i + 1, 2).ToCharArray()
            Dim digits = s.Substring(i + 3)
            If mode = esriMGRSModeEnum.esriMGRSMode_Old AndAlso utm.Item1 <> 0 Then
                ' The old (AL) lettering scheme shifts the 100 km row letters by ten.
                Const rows As String = "ABCDEFGHJKLMNPQRSTUV"
                square(1) = rows((rows.IndexOf(square(1)) + 10) Mod 20)
            End If
            Dim half = digits.Length \ 2
            Dim parts = {gzd, New String(square), digits.Substring(0, half), digits.Substring(half)}
            Return String.Join(If(addSpaces, " ", ""), parts).Trim()
        End Function
    End Class

    Public Class Point
        Inherits PointClass
    End Class

    Public Class MultipointClass
        Inherits GeometryBase
        Implements IPointCollection

        Friend Coords As New List(Of Nts.Coordinate)

        Friend Overrides Sub CopyVertices()
            Coords = Coords.Select(Function(c) c.Copy()).ToList()
        End Sub

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryMultipoint
            End Get
        End Property

        Public Overrides Sub SetEmpty()
            Coords.Clear()
        End Sub

        Friend Overrides Function ToNts() As Nts.Geometry
            Return GeometryOps.Factory.CreateMultiPointFromCoords(Coords.ToArray())
        End Function

        Friend Overrides Sub MapCoords(ByVal f As Func(Of Nts.Coordinate, Nts.Coordinate))
            For i = 0 To Coords.Count - 1
                Coords(i) = f(Coords(i))
            Next
        End Sub

        Public ReadOnly Property PointCount As Integer Implements IPointCollection.PointCount
            Get
                Return Coords.Count
            End Get
        End Property

        Public ReadOnly Property Point(ByVal i As Integer) As IPoint Implements IPointCollection.Point
            Get
                Return New PointClass(Coords(i).X, Coords(i).Y, SpatialReference)
            End Get
        End Property

        Public Sub AddPointCollection(ByVal newPoints As IPointCollection) Implements IPointCollection.AddPointCollection
            For i = 0 To newPoints.PointCount - 1
                Dim p = newPoints.Point(i)
                Coords.Add(New Nts.Coordinate(p.X, p.Y))
            Next
        End Sub
    End Class

    Public Class EnvelopeClass
        Inherits GeometryBase
        Implements IEnvelope, IArea

        Private mXMin As Double = Double.NaN, mYMin As Double = Double.NaN
        Private mXMax As Double = Double.NaN, mYMax As Double = Double.NaN

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryEnvelope
            End Get
        End Property

        Public Overrides Sub SetEmpty()
            mXMin = Double.NaN : mYMin = Double.NaN : mXMax = Double.NaN : mYMax = Double.NaN
        End Sub

        Private ReadOnly Property IsEmpty As Boolean
            Get
                Return Double.IsNaN(mXMin) OrElse Double.IsNaN(mYMin) OrElse Double.IsNaN(mXMax) OrElse Double.IsNaN(mYMax)
            End Get
        End Property

        Public Property XMin As Double Implements IEnvelope.XMin
            Get
                Return mXMin
            End Get
            Set(ByVal value As Double)
                Dim w = Width
                mXMin = value
                If Double.IsNaN(mXMax) OrElse mXMax < value Then mXMax = value + If(Double.IsNaN(w), 0, w)
            End Set
        End Property

        Public Property YMin As Double Implements IEnvelope.YMin
            Get
                Return mYMin
            End Get
            Set(ByVal value As Double)
                Dim h = Height
                mYMin = value
                If Double.IsNaN(mYMax) OrElse mYMax < value Then mYMax = value + If(Double.IsNaN(h), 0, h)
            End Set
        End Property

        Public Property Width As Double Implements IEnvelope.Width
            Get
                Return mXMax - mXMin
            End Get
            Set(ByVal value As Double)
                If Double.IsNaN(mXMin) Then mXMin = 0
                mXMax = mXMin + value
            End Set
        End Property

        Public Property Height As Double Implements IEnvelope.Height
            Get
                Return mYMax - mYMin
            End Get
            Set(ByVal value As Double)
                If Double.IsNaN(mYMin) Then mYMin = 0
                mYMax = mYMin + value
            End Set
        End Property

        Public Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double) Implements IEnvelope.PutCoords
            mXMin = Math.Min(XMin, XMax) : mXMax = Math.Max(XMin, XMax)
            mYMin = Math.Min(YMin, YMax) : mYMax = Math.Max(YMin, YMax)
        End Sub

        Public Sub CenterAt(ByVal p As IPoint) Implements IEnvelope.CenterAt
            Dim w = Width, h = Height
            mXMin = p.X - w / 2 : mXMax = p.X + w / 2
            mYMin = p.Y - h / 2 : mYMax = p.Y + h / 2
        End Sub

        Public ReadOnly Property Area As Double Implements IArea.Area
            Get
                Return If(IsEmpty, 0, Width * Height)
            End Get
        End Property

        Public ReadOnly Property Centroid As IPoint Implements IArea.Centroid
            Get
                Return New PointClass((mXMin + mXMax) / 2, (mYMin + mYMax) / 2, SpatialReference)
            End Get
        End Property

        Friend Overrides Function ToNts() As Nts.Geometry
            If IsEmpty Then Return GeometryOps.Factory.CreatePolygon()
            Return GeometryOps.Factory.ToGeometry(New Nts.Envelope(mXMin, mXMax, mYMin, mYMax))
        End Function

        Friend Overrides Sub MapCoords(ByVal f As Func(Of Nts.Coordinate, Nts.Coordinate))
            If IsEmpty Then Return
            Dim a = f(New Nts.Coordinate(mXMin, mYMin)), b = f(New Nts.Coordinate(mXMax, mYMax))
            PutCoords(a.X, a.Y, b.X, b.Y)
        End Sub
    End Class

    Public Class Envelope
        Inherits EnvelopeClass
    End Class

    ''' <summary>Curves: one or more parts, each a list of vertices (a segment is one part of two vertices).</summary>
    Public MustInherit Class CurveBase
        Inherits GeometryBase
        Implements ICurve

        Friend Parts As New List(Of List(Of Nts.Coordinate))

        Public Overrides Sub SetEmpty()
            Parts.Clear()
        End Sub

        Friend Overrides Sub CopyVertices()
            Parts = Parts.Select(Function(p) p.Select(Function(c) c.Copy()).ToList()).ToList()
        End Sub

        Friend Overrides Sub MapCoords(ByVal f As Func(Of Nts.Coordinate, Nts.Coordinate))
            For Each part In Parts
                For i = 0 To part.Count - 1
                    part(i) = f(part(i))
                Next
            Next
        End Sub

        Public ReadOnly Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                Dim p As New PointClass() With {.SpatialReference = SpatialReference}
                If Parts.Count > 0 AndAlso Parts(0).Count > 0 Then p.PutCoords(Parts(0)(0).X, Parts(0)(0).Y)
                Return p
            End Get
        End Property

        Public ReadOnly Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                Dim p As New PointClass() With {.SpatialReference = SpatialReference}
                If Parts.Count > 0 AndAlso Parts(Parts.Count - 1).Count > 0 Then
                    Dim last = Parts(Parts.Count - 1)
                    p.PutCoords(last(last.Count - 1).X, last(last.Count - 1).Y)
                End If
                Return p
            End Get
        End Property

        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Dim total = 0.0
                For Each part In Parts
                    For i = 1 To part.Count - 1
                        total += part(i - 1).Distance(part(i))
                    Next
                Next
                Return total
            End Get
        End Property

        Public Sub ReverseOrientation() Implements ICurve.ReverseOrientation
            Parts.Reverse()
            For Each part In Parts
                part.Reverse()
            Next
        End Sub

        Private Function ClampDistance(ByVal d As Double, ByVal asRatio As Boolean) As Double
            Dim len = Length
            If asRatio Then d *= len
            Return Math.Max(0, Math.Min(len, d))
        End Function

        ''' <summary>Point at distance d along the parts, and the direction of the segment there.</summary>
        Private Sub Locate(ByVal d As Double, ByRef at As Nts.Coordinate, ByRef dirX As Double, ByRef dirY As Double)
            Dim walked = 0.0
            at = Nothing
            For Each part In Parts
                For i = 1 To part.Count - 1
                    Dim a = part(i - 1), b = part(i)
                    Dim segLen = a.Distance(b)
                    If segLen = 0 Then Continue For
                    dirX = (b.X - a.X) / segLen : dirY = (b.Y - a.Y) / segLen
                    at = b
                    If walked + segLen >= d Then
                        Dim t = (d - walked) / segLen
                        at = New Nts.Coordinate(a.X + t * (b.X - a.X), a.Y + t * (b.Y - a.Y))
                        Return
                    End If
                    walked += segLen
                Next
            Next
            If at Is Nothing Then Throw New InvalidOperationException("The curve is empty.")
        End Sub

        Public Sub QueryPoint(ByVal extension As esriSegmentExtension, ByVal distanceAlongCurve As Double, ByVal asRatio As Boolean, ByVal outPoint As IPoint) Implements ICurve.QueryPoint
            Dim at As Nts.Coordinate = Nothing, dx, dy As Double
            Locate(ClampDistance(distanceAlongCurve, asRatio), at, dx, dy)
            outPoint.PutCoords(at.X, at.Y)
            outPoint.SpatialReference = SpatialReference
        End Sub

        Public Sub QueryNormal(ByVal extension As esriSegmentExtension, ByVal distanceAlongCurve As Double, ByVal asRatio As Boolean, ByVal length As Double, ByVal normal As ILine) Implements ICurve.QueryNormal
            Dim at As Nts.Coordinate = Nothing, dx, dy As Double
            Locate(ClampDistance(distanceAlongCurve, asRatio), at, dx, dy)
            ' The tangent turned a quarter counter-clockwise.
            normal.PutCoords(New PointClass(at.X, at.Y, SpatialReference), New PointClass(at.X - dy * length, at.Y + dx * length, SpatialReference))
        End Sub

        Public Sub QueryPointAndDistance(ByVal extension As esriSegmentExtension, ByVal inPoint As IPoint, ByVal asRatio As Boolean, ByRef outPoint As IPoint, ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean) Implements ICurve.QueryPointAndDistance
            Dim px = inPoint.X, py = inPoint.Y
            Dim best = Double.MaxValue, walked = 0.0
            Dim bestX, bestY, bestAlong As Double
            For Each part In Parts
                For i = 1 To part.Count - 1
                    Dim a = part(i - 1), b = part(i)
                    Dim segLen = a.Distance(b)
                    Dim t = 0.0
                    If segLen > 0 Then t = Math.Max(0, Math.Min(1, ((px - a.X) * (b.X - a.X) + (py - a.Y) * (b.Y - a.Y)) / (segLen * segLen)))
                    Dim qx = a.X + t * (b.X - a.X), qy = a.Y + t * (b.Y - a.Y)
                    Dim dist = Math.Sqrt((px - qx) ^ 2 + (py - qy) ^ 2)
                    If dist < best Then
                        best = dist : bestX = qx : bestY = qy : bestAlong = walked + t * segLen
                        bRightSide = ((b.X - a.X) * (py - a.Y) - (b.Y - a.Y) * (px - a.X)) < 0
                    End If
                    walked += segLen
                Next
            Next
            If best = Double.MaxValue Then Throw New InvalidOperationException("The curve is empty.")
            If outPoint Is Nothing Then outPoint = New PointClass()
            outPoint.PutCoords(bestX, bestY)
            outPoint.SpatialReference = SpatialReference
            distanceFromCurve = best
            distanceAlongCurve = If(asRatio AndAlso walked > 0, bestAlong / walked, bestAlong)
        End Sub

        Public Sub GetSubcurve(ByVal fromDistance As Double, ByVal toDistance As Double, ByVal asRatio As Boolean, ByRef outSubcurve As ICurve) Implements ICurve.GetSubcurve
            Dim d0 = ClampDistance(Math.Min(fromDistance, toDistance), asRatio)
            Dim d1 = ClampDistance(Math.Max(fromDistance, toDistance), asRatio)
            Dim result As CurveBase = If(TypeOf Me Is LineClass, CType(New LineClass(), CurveBase), New PolylineClass())
            Dim walked = 0.0
            For Each part In Parts
                Dim piece As New List(Of Nts.Coordinate)
                For i = 1 To part.Count - 1
                    Dim a = part(i - 1), b = part(i)
                    Dim segLen = a.Distance(b)
                    Dim s0 = walked, s1 = walked + segLen
                    walked = s1
                    If segLen = 0 OrElse s1 < d0 OrElse s0 > d1 Then Continue For
                    Dim t0 = Math.Max(0, (d0 - s0) / segLen), t1 = Math.Min(1, (d1 - s0) / segLen)
                    Dim p0 As New Nts.Coordinate(a.X + t0 * (b.X - a.X), a.Y + t0 * (b.Y - a.Y))
                    Dim p1 As New Nts.Coordinate(a.X + t1 * (b.X - a.X), a.Y + t1 * (b.Y - a.Y))
                    If piece.Count = 0 Then piece.Add(p0)
                    If Not piece(piece.Count - 1).Equals2D(p1) Then piece.Add(p1)
                Next
                If piece.Count = 1 Then piece.Add(piece(0).Copy())
                If piece.Count > 0 Then result.Parts.Add(piece)
            Next
            result.SpatialReference = SpatialReference
            outSubcurve = result
        End Sub
    End Class

    Public Class LineClass
        Inherits CurveBase
        Implements ILine, IConstructLine

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryLine
            End Get
        End Property

        Public Sub PutCoords(ByVal from As IPoint, ByVal [to] As IPoint) Implements ILine.PutCoords
            Parts.Clear()
            Parts.Add(New List(Of Nts.Coordinate) From {New Nts.Coordinate(from.X, from.Y), New Nts.Coordinate([to].X, [to].Y)})
            If SpatialReference Is Nothing Then SpatialReference = from.SpatialReference
        End Sub

        Public ReadOnly Property Angle As Double Implements ILine.Angle
            Get
                Dim a = Parts(0)(0), b = Parts(0)(1)
                Return Math.Atan2(b.Y - a.Y, b.X - a.X)
            End Get
        End Property

        Public Sub ConstructAngleBisector(ByVal from As IPoint, ByVal through As IPoint, ByVal [to] As IPoint, ByVal length As Double, ByVal useAcuteAngle As Boolean) Implements IConstructLine.ConstructAngleBisector
            Dim a1 = Math.Atan2(from.Y - through.Y, from.X - through.X)
            Dim a2 = Math.Atan2([to].Y - through.Y, [to].X - through.X)
            ' The angle swept counter-clockwise from the "from" direction to the "to" direction.
            Dim sweep = a2 - a1
            While sweep < 0
                sweep += 2 * Math.PI
            End While
            If useAcuteAngle AndAlso sweep > Math.PI Then sweep -= 2 * Math.PI
            Dim bis = a1 + sweep / 2
            Parts.Clear()
            Parts.Add(New List(Of Nts.Coordinate) From {New Nts.Coordinate(through.X, through.Y), New Nts.Coordinate(through.X + length * Math.Cos(bis), through.Y + length * Math.Sin(bis))})
            SpatialReference = through.SpatialReference
        End Sub

        Friend Overrides Function ToNts() As Nts.Geometry
            If Parts.Count = 0 Then Return GeometryOps.Factory.CreateLineString()
            Return GeometryOps.Factory.CreateLineString(Parts(0).ToArray())
        End Function
    End Class

    Public Class Line
        Inherits LineClass
    End Class

    ''' <summary>Curves whose vertices form point and segment collections (paths, rings, polylines, polygons).</summary>
    Public MustInherit Class PointSequenceBase
        Inherits CurveBase
        Implements IPointCollection, ISegmentCollection

        Public ReadOnly Property PointCount As Integer Implements IPointCollection.PointCount
            Get
                Dim n = 0
                For Each part In Parts
                    n += part.Count
                Next
                Return n
            End Get
        End Property

        Public ReadOnly Property Point(ByVal i As Integer) As IPoint Implements IPointCollection.Point
            Get
                For Each part In Parts
                    If i < part.Count Then Return New PointClass(part(i).X, part(i).Y, SpatialReference)
                    i -= part.Count
                Next
                Throw New ArgumentOutOfRangeException(NameOf(i))
            End Get
        End Property

        Public Sub AddPointCollection(ByVal newPoints As IPointCollection) Implements IPointCollection.AddPointCollection
            If Parts.Count = 0 Then Parts.Add(New List(Of Nts.Coordinate))
            Dim target = Parts(Parts.Count - 1)
            For i = 0 To newPoints.PointCount - 1
                Dim p = newPoints.Point(i)
                target.Add(New Nts.Coordinate(p.X, p.Y))
            Next
        End Sub

        Private Function AllSegments() As List(Of ISegment)
            Dim list As New List(Of ISegment)
            For Each part In Parts
                For i = 1 To part.Count - 1
                    Dim seg As New LineClass() With {.SpatialReference = SpatialReference}
                    seg.Parts.Add(New List(Of Nts.Coordinate) From {part(i - 1).Copy(), part(i).Copy()})
                    list.Add(seg)
                Next
            Next
            Return list
        End Function

        Public ReadOnly Property SegmentCount As Integer Implements ISegmentCollection.SegmentCount
            Get
                Dim n = 0
                For Each part In Parts
                    n += Math.Max(0, part.Count - 1)
                Next
                Return n
            End Get
        End Property

        ''' <summary>
        ''' The before and after arguments are never read, so the segment always goes at the end: it
        ''' extends the last part when it starts where that part ends, and otherwise starts a new
        ''' part. ArcObjects instead inserts the segment at the position those arguments name.
        ''' </summary>
        Public Sub AddSegment(ByVal inSegment As ISegment, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements ISegmentCollection.AddSegment
            Dim f = inSegment.FromPoint, t = inSegment.ToPoint
            Dim a As New Nts.Coordinate(f.X, f.Y), b As New Nts.Coordinate(t.X, t.Y)
            If Parts.Count > 0 AndAlso Parts(Parts.Count - 1).Count > 0 AndAlso Parts(Parts.Count - 1)(Parts(Parts.Count - 1).Count - 1).Equals2D(a) Then
                Parts(Parts.Count - 1).Add(b)
            Else
                Parts.Add(New List(Of Nts.Coordinate) From {a, b})
            End If
            If SpatialReference Is Nothing Then SpatialReference = inSegment.SpatialReference
        End Sub

        Public Sub AddSegments(ByVal count As Integer, ByRef newSegments As ISegment) Implements ISegmentCollection.AddSegments
            For i = 0 To count - 1
                AddSegment(GeometryOps.ElementAt(newSegments, i))
            Next
        End Sub

        Public Sub QuerySegments(ByVal index As Integer, ByVal count As Integer, ByRef segments As ISegment) Implements ISegmentCollection.QuerySegments
            Dim all = AllSegments()
            If index < 0 OrElse count < 0 OrElse index + count > all.Count Then Throw New ArgumentOutOfRangeException(NameOf(count))
            For i = 0 To count - 1
                GeometryOps.SetElementAt(segments, i, all(index + i))
            Next
        End Sub
    End Class

    Public Class Path
        Inherits PointSequenceBase
        Implements IPath

        Public Sub New()
            Parts.Add(New List(Of Nts.Coordinate))
        End Sub

        Friend Sub New(ByVal coords As List(Of Nts.Coordinate), ByVal sr As ISpatialReference)
            Parts.Add(coords)
            SpatialReference = sr
        End Sub

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPath
            End Get
        End Property

        Friend Overrides Function ToNts() As Nts.Geometry
            Return GeometryOps.LineOf(Parts(0))
        End Function
    End Class

    Public Class Ring
        Inherits PointSequenceBase
        Implements IRing

        Public Sub New()
            Parts.Add(New List(Of Nts.Coordinate))
        End Sub

        Friend Sub New(ByVal coords As List(Of Nts.Coordinate), ByVal sr As ISpatialReference)
            Parts.Add(coords)
            SpatialReference = sr
        End Sub

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryRing
            End Get
        End Property

        Public ReadOnly Property IsExterior As Boolean Implements IRing.IsExterior
            Get
                Dim c = GeometryOps.Closed(Parts(0))
                Return c.Length >= 4 AndAlso Not NetTopologySuite.Algorithm.Orientation.IsCCW(c)
            End Get
        End Property

        Friend Overrides Function ToNts() As Nts.Geometry
            Return GeometryOps.LineOf(GeometryOps.Closed(Parts(0)).ToList())
        End Function
    End Class

    Public Class PolylineClass
        Inherits PointSequenceBase
        Implements IPolyline, IGeometryCollection

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolyline
            End Get
        End Property

        Friend Overrides Function ToNts() As Nts.Geometry
            Dim lines As New List(Of Nts.LineString)
            For Each part In Parts
                If part.Count >= 2 Then lines.Add(GeometryOps.Factory.CreateLineString(part.ToArray()))
            Next
            If lines.Count = 1 Then Return lines(0)
            Return GeometryOps.Factory.CreateMultiLineString(lines.ToArray())
        End Function

        Public Overrides ReadOnly Property Boundary As IGeometry
            Get
                ' Ends of the paths that are not closed.
                Dim mp As New MultipointClass() With {.SpatialReference = SpatialReference}
                For Each part In Parts
                    If part.Count >= 2 AndAlso Not part(0).Equals2D(part(part.Count - 1)) Then
                        mp.Coords.Add(part(0).Copy())
                        mp.Coords.Add(part(part.Count - 1).Copy())
                    End If
                Next
                Return mp
            End Get
        End Property

        Public Overrides ReadOnly Property IsSimple As Boolean
            Get
                For Each part In Parts
                    If part.Count < 2 Then Return False
                    For i = 1 To part.Count - 1
                        If part(i - 1).Equals2D(part(i)) Then Return False
                    Next
                Next
                Return True
            End Get
        End Property

        Public Overrides Sub Simplify()
            ' Drops repeated vertices and parts of no length.
            For Each part In Parts
                For i = part.Count - 1 To 1 Step -1
                    If part(i - 1).Equals2D(part(i)) Then part.RemoveAt(i)
                Next
            Next
            Parts.RemoveAll(Function(p) p.Count < 2)
            MyBase.Simplify()
        End Sub

        Public Overrides Sub Cut(ByVal cutter As IPolyline, ByRef leftGeom As IGeometry, ByRef rightGeom As IGeometry)
            Dim cutLine = GeometryOps.ToNts(cutter)
            ' The pieces between crossings, each put on the side of the cutter it lies on.
            Dim leftPieces As New List(Of Nts.Geometry), rightPieces As New List(Of Nts.Geometry)
            Dim cutCurve = CType(cutter, ICurve)
            For Each piece In GeometryOps.Components(ToNts().Difference(cutLine)).OfType(Of Nts.LineString)()
                Dim mid = New NetTopologySuite.LinearReferencing.LengthIndexedLine(piece).ExtractPoint(piece.Length / 2)
                Dim onCut As IPoint = Nothing, along, dist As Double, isRight As Boolean
                cutCurve.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, New PointClass(mid.X, mid.Y, Nothing), False, onCut, along, dist, isRight)
                If isRight Then rightPieces.Add(piece) Else leftPieces.Add(piece)
            Next
            If leftPieces.Count = 0 OrElse rightPieces.Count = 0 Then Throw New InvalidOperationException("The cutter does not cut the polyline.")
            leftGeom = GeometryOps.FromNts(GeometryOps.Factory.BuildGeometry(leftPieces), esriGeometryType.esriGeometryPolyline, SpatialReference)
            rightGeom = GeometryOps.FromNts(GeometryOps.Factory.BuildGeometry(rightPieces), esriGeometryType.esriGeometryPolyline, SpatialReference)
        End Sub

        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Parts.Count
            End Get
        End Property

        Public ReadOnly Property Geometry(ByVal index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return New Path(Parts(index), SpatialReference)
            End Get
        End Property

        Public Sub AddGeometries(ByVal count As Integer, ByRef newGeometries As IGeometry) Implements IGeometryCollection.AddGeometries
            For i = 0 To count - 1
                Dim c = TryCast(GeometryOps.ElementAt(newGeometries, i), CurveBase)
                If c Is Nothing Then Throw New ArgumentException("A polyline takes paths.")
                For Each part In c.Parts
                    ' A ring added to a polyline keeps its closing segment.
                    Parts.Add(If(TypeOf c Is Ring, GeometryOps.Closed(part).ToList(), part.Select(Function(p) p.Copy()).ToList()))
                Next
            Next
        End Sub

        Public Sub RemoveGeometries(ByVal index As Integer, ByVal count As Integer) Implements IGeometryCollection.RemoveGeometries
            Parts.RemoveRange(index, count)
        End Sub
    End Class

    Public Class Polyline
        Inherits PolylineClass
    End Class

    Public Class PolygonClass
        Inherits PointSequenceBase
        Implements IPolygon, IArea, IGeometryCollection

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property

        Friend Overrides Function ToNts() As Nts.Geometry
            Return GeometryOps.PolygonOf(Parts)
        End Function

        Private Sub SetFromNts(ByVal n As Nts.Geometry)
            Parts = CType(GeometryOps.FromNts(n, esriGeometryType.esriGeometryPolygon, Nothing), PolygonClass).Parts
        End Sub

        Public Overrides ReadOnly Property IsSimple As Boolean
            Get
                Dim n = ToNts()
                If Not n.IsValid Then Return False
                For Each part In Parts
                    If part.Count < 4 OrElse Not part(0).Equals2D(part(part.Count - 1)) Then Return False
                Next
                ' Exterior rings clockwise, holes counter-clockwise: a simple polygon reads back unchanged.
                Return CType(GeometryOps.FromNts(n, esriGeometryType.esriGeometryPolygon, Nothing), PolygonClass).Parts.Count = Parts.Count AndAlso
                    Parts.All(Function(p) (Not NetTopologySuite.Algorithm.Orientation.IsCCW(p.ToArray())) = IsShell(p, n))
            End Get
        End Property

        Private Shared Function IsShell(ByVal ring As List(Of Nts.Coordinate), ByVal n As Nts.Geometry) As Boolean
            For Each g In GeometryOps.Components(n)
                Dim poly = TryCast(g, Nts.Polygon)
                If poly IsNot Nothing AndAlso poly.Shell.Coordinates.Length = ring.Count AndAlso
                    New HashSet(Of Nts.Coordinate)(poly.Shell.Coordinates).SetEquals(ring) Then Return True
            Next
            Return False
        End Function

        Public Overrides Sub Simplify()
            Dim n = ToNts()
            If Not n.IsValid Then n = NetTopologySuite.Geometries.Utilities.GeometryFixer.Fix(n)
            SetFromNts(n)
            MyBase.Simplify()
        End Sub

        Public Overrides Sub Cut(ByVal cutter As IPolyline, ByRef leftGeom As IGeometry, ByRef rightGeom As IGeometry)
            Dim area = ToNts()
            Dim cutLine = GeometryOps.ToNts(cutter)
            ' The rings and the cutter noded together and rebuilt as faces; the faces inside the polygon are its pieces.
            Dim polygonizer As New NetTopologySuite.Operation.Polygonize.Polygonizer()
            polygonizer.Add(area.Boundary.Union(cutLine))
            Dim cutSegments As New List(Of (A As Nts.Coordinate, B As Nts.Coordinate))
            For Each part In CType(cutter, PointSequenceBase).Parts
                For i = 1 To part.Count - 1
                    cutSegments.Add((part(i - 1), part(i)))
                Next
            Next
            Dim tolerance = Math.Max(area.EnvelopeInternal.Width, area.EnvelopeInternal.Height) * 0.000000001
            Dim leftPieces As New List(Of Nts.Geometry), rightPieces As New List(Of Nts.Geometry)
            For Each face In polygonizer.GetPolygons().Cast(Of Nts.Polygon)()
                If Not area.Contains(face.InteriorPoint) Then Continue For
                Dim side = SideOfCutter(face, cutSegments, tolerance)
                If side < 0 Then leftPieces.Add(face)
                If side > 0 Then rightPieces.Add(face)
            Next
            If leftPieces.Count = 0 OrElse rightPieces.Count = 0 Then Throw New InvalidOperationException("The cutter does not cut the polygon.")
            leftGeom = GeometryOps.FromNts(GeometryOps.Factory.BuildGeometry(leftPieces).Union(), esriGeometryType.esriGeometryPolygon, SpatialReference)
            rightGeom = GeometryOps.FromNts(GeometryOps.Factory.BuildGeometry(rightPieces).Union(), esriGeometryType.esriGeometryPolygon, SpatialReference)
        End Sub

        ''' <summary>
        ''' -1 when the face lies left of the cutter, 1 when right, 0 when no edge of it runs along the cutter.
        ''' With the shell counter-clockwise the face is left of each of its edges, so an edge running the
        ''' cutter's way puts the face on the cutter's left.
        ''' </summary>
        Private Shared Function SideOfCutter(ByVal face As Nts.Polygon, ByVal cutSegments As List(Of (A As Nts.Coordinate, B As Nts.Coordinate)), ByVal tolerance As Double) As Integer
            Dim shell = face.Shell.Coordinates.ToArray()
            If Not NetTopologySuite.Algorithm.Orientation.IsCCW(shell) Then Array.Reverse(shell)
            For i = 1 To shell.Length - 1
                Dim a = shell(i - 1), b = shell(i)
                If a.Distance(b) <= tolerance Then Continue For
                For Each seg In cutSegments
                    Dim ls As New Nts.LineSegment(seg.A, seg.B)
                    If ls.Distance(a) <= tolerance AndAlso ls.Distance(b) <= tolerance Then
                        Dim dot = (b.X - a.X) * (seg.B.X - seg.A.X) + (b.Y - a.Y) * (seg.B.Y - seg.A.Y)
                        Return If(dot > 0, -1, 1)
                    End If
                Next
            Next
            Return 0
        End Function

        Public Sub SimplifyPreserveFromTo() Implements IPolygon.SimplifyPreserveFromTo
            For Each part In Parts
                If part.Count > 0 AndAlso Not part(0).Equals2D(part(part.Count - 1)) Then part.Add(part(0).Copy())
            Next
            Parts.RemoveAll(Function(p) p.Count < 4)
            If Parts.Count = 1 Then
                If NetTopologySuite.Algorithm.Orientation.IsCCW(Parts(0).ToArray()) Then Parts(0).Reverse()
            Else
                Simplify()
            End If
        End Sub

        Public ReadOnly Property Area As Double Implements IArea.Area
            Get
                Return ToNts().Area
            End Get
        End Property

        Public ReadOnly Property Centroid As IPoint Implements IArea.Centroid
            Get
                Dim c = ToNts().Centroid
                Dim p As New PointClass() With {.SpatialReference = SpatialReference}
                If Not c.IsEmpty Then p.PutCoords(c.X, c.Y)
                Return p
            End Get
        End Property

        Public Overrides ReadOnly Property Boundary As IGeometry
            Get
                Dim pl As New PolylineClass() With {.SpatialReference = SpatialReference}
                For Each part In Parts
                    pl.Parts.Add(GeometryOps.Closed(part).ToList())
                Next
                Return pl
            End Get
        End Property

        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return Parts.Count
            End Get
        End Property

        Public ReadOnly Property Geometry(ByVal index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return New Ring(Parts(index), SpatialReference)
            End Get
        End Property

        Public Sub AddGeometries(ByVal count As Integer, ByRef newGeometries As IGeometry) Implements IGeometryCollection.AddGeometries
            For i = 0 To count - 1
                Dim c = TryCast(GeometryOps.ElementAt(newGeometries, i), CurveBase)
                If c Is Nothing Then Throw New ArgumentException("A polygon takes rings.")
                For Each part In c.Parts
                    Parts.Add(part.Select(Function(p) p.Copy()).ToList())
                Next
            Next
        End Sub

        Public Sub RemoveGeometries(ByVal index As Integer, ByVal count As Integer) Implements IGeometryCollection.RemoveGeometries
            Parts.RemoveRange(index, count)
        End Sub
    End Class

    Public Class Polygon
        Inherits PolygonClass
    End Class

    Public Interface GeometryBag
        Inherits IGeometry, IGeometryCollection, IEnumGeometry
    End Interface

    Public Class GeometryBagClass
        Inherits GeometryBase
        Implements GeometryBag

        Private mItems As New List(Of IGeometry)

        Friend Overrides Sub CopyVertices()
            mItems = mItems.Select(Function(g) CType(CType(g, IClone).Clone(), IGeometry)).ToList()
            mCursor = 0
        End Sub
        Private mCursor As Integer

        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryBag
            End Get
        End Property

        Public Overrides Sub SetEmpty()
            mItems.Clear()
            mCursor = 0
        End Sub

        Friend Overrides Function ToNts() As Nts.Geometry
            Return GeometryOps.Factory.CreateGeometryCollection(mItems.Select(Function(g) GeometryOps.ToNts(g)).ToArray())
        End Function

        Friend Overrides Sub MapCoords(ByVal f As Func(Of Nts.Coordinate, Nts.Coordinate))
            For Each g In mItems
                CType(g, GeometryBase).MapCoords(f)
            Next
        End Sub

        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return mItems.Count
            End Get
        End Property

        Public ReadOnly Property Geometry(ByVal index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return mItems(index)
            End Get
        End Property

        Public Sub AddGeometries(ByVal count As Integer, ByRef newGeometries As IGeometry) Implements IGeometryCollection.AddGeometries
            For i = 0 To count - 1
                mItems.Add(GeometryOps.ElementAt(newGeometries, i))
            Next
        End Sub

        Public Sub RemoveGeometries(ByVal index As Integer, ByVal count As Integer) Implements IGeometryCollection.RemoveGeometries
            mItems.RemoveRange(index, count)
        End Sub

        Public ReadOnly Property Count As Integer Implements IEnumGeometry.Count
            Get
                Return mItems.Count
            End Get
        End Property

        Public Function [Next]() As IGeometry Implements IEnumGeometry.Next
            If mCursor >= mItems.Count Then Return Nothing
            mCursor += 1
            Return mItems(mCursor - 1)
        End Function

        Public Sub Reset() Implements IEnumGeometry.Reset
            mCursor = 0
        End Sub
    End Class

    Public Class GeometryEnvironment
        Implements IGeometryFactory

        ''' <summary>
        ''' Only the polyline shape type is handled; every other type throws ArgumentException,
        ''' while ArcObjects creates an empty geometry for each of its shape types.
        ''' </summary>
        Public Sub CreateEmptyGeometryByESRIType(ByVal shapeType As esriShapeType, ByRef outGeometry As IGeometry) Implements IGeometryFactory.CreateEmptyGeometryByESRIType
            Select Case shapeType
                Case esriShapeType.esriShapePolyline
                    outGeometry = New PolylineClass()
                Case Else
                    Throw New ArgumentException("Unknown shape type " & shapeType.ToString())
            End Select
        End Sub
    End Class

    ''' <summary>
    ''' Well-known text of a shape, as the geodatabase stand-in keeps it in its files (without the
    ''' spatial reference, which the feature class holds).
    ''' </summary>
    Friend Module GeometryText
        Friend Function ToText(ByVal g As IGeometry) As String
            Return New NetTopologySuite.IO.WKTWriter().Write(GeometryOps.ToNts(g))
        End Function

        Friend Function FromText(ByVal text As String) As IGeometry
            Dim n = New NetTopologySuite.IO.WKTReader().Read(text)
            If TypeOf n Is Nts.Point Then Return GeometryOps.FromNts(n, esriGeometryType.esriGeometryPoint, Nothing)
            If TypeOf n Is Nts.MultiPoint Then Return GeometryOps.FromNts(n, esriGeometryType.esriGeometryMultipoint, Nothing)
            If TypeOf n Is Nts.Polygon OrElse TypeOf n Is Nts.MultiPolygon Then Return GeometryOps.FromNts(n, esriGeometryType.esriGeometryPolygon, Nothing)
            If TypeOf n Is Nts.LineString OrElse TypeOf n Is Nts.MultiLineString Then
                ' Each line string is one path, in its order (no merging of paths that touch).
                Dim pl As New PolylineClass()
                For i = 0 To n.NumGeometries - 1
                    If Not n.GetGeometryN(i).IsEmpty Then pl.Parts.Add(n.GetGeometryN(i).Coordinates.ToList())
                Next
                Return pl
            End If
            Return GeometryOps.FromNts(n, esriGeometryType.esriGeometryBag, Nothing)
        End Function
    End Module

    ''' <summary>Conversions between the stand-in geometries and NetTopologySuite.</summary>
    Friend Module GeometryOps
        Friend ReadOnly Factory As New Nts.GeometryFactory()

        ''' <summary>
        ''' COM array idiom: callers pass the first element of their array by reference (as in
        ''' AddSegments(n, SegArray(0))); element i lies i places further on in the same array.
        ''' </summary>
        Friend Function ElementAt(Of T)(ByRef first As T, ByVal i As Integer) As T
            If i = 0 Then Return first
            Return System.Runtime.CompilerServices.Unsafe.Add(first, i)
        End Function

        Friend Sub SetElementAt(Of T)(ByRef first As T, ByVal i As Integer, ByVal value As T)
            If i = 0 Then
                first = value
            Else
                Store(System.Runtime.CompilerServices.Unsafe.Add(first, i), value)
            End If
        End Sub

        Private Sub Store(Of T)(ByRef target As T, ByVal value As T)
            target = value
        End Sub

        Friend Function ToNts(ByVal g As IGeometry) As Nts.Geometry
            If g Is Nothing Then Throw New ArgumentNullException("other")
            Dim gb = TryCast(g, GeometryBase)
            If gb Is Nothing Then Throw New ArgumentException("Not a geometry of this library: " & g.GetType().FullName)
            Return gb.ToNts()
        End Function

        Friend Function Closed(ByVal coords As List(Of Nts.Coordinate)) As Nts.Coordinate()
            Dim list = coords.Select(Function(c) c.Copy()).ToList()
            If list.Count > 0 AndAlso Not list(0).Equals2D(list(list.Count - 1)) Then list.Add(list(0).Copy())
            Return list.ToArray()
        End Function

        Friend Function LineOf(ByVal coords As List(Of Nts.Coordinate)) As Nts.Geometry
            If coords.Count < 2 Then Return Factory.CreateLineString()
            Return Factory.CreateLineString(coords.ToArray())
        End Function

        ''' <summary>Rings to polygons: each clockwise ring is a shell, each counter-clockwise ring a hole of the shell around it.</summary>
        Friend Function PolygonOf(ByVal rings As List(Of List(Of Nts.Coordinate))) As Nts.Geometry
            Dim shells As New List(Of Nts.LinearRing), holes As New List(Of Nts.LinearRing)
            For Each r In rings
                Dim c = Closed(r)
                If c.Length < 4 Then Continue For
                Dim lr = Factory.CreateLinearRing(c)
                If NetTopologySuite.Algorithm.Orientation.IsCCW(c) Then holes.Add(lr) Else shells.Add(lr)
            Next
            Dim holesOf = shells.Select(Function(s) New List(Of Nts.LinearRing)).ToList()
            For Each h In holes
                Dim owner = -1
                For i = 0 To shells.Count - 1
                    If Factory.CreatePolygon(shells(i)).Contains(Factory.CreatePoint(h.GetCoordinateN(0))) Then owner = i : Exit For
                Next
                If owner >= 0 Then
                    holesOf(owner).Add(h)
                Else
                    shells.Add(Factory.CreateLinearRing(h.Coordinates.Reverse().ToArray()))
                    holesOf.Add(New List(Of Nts.LinearRing))
                End If
            Next
            Dim polys = shells.Select(Function(s, i) Factory.CreatePolygon(s, holesOf(i).ToArray())).ToArray()
            If polys.Length = 1 Then Return polys(0)
            Return Factory.CreateMultiPolygon(polys)
        End Function

        Friend Iterator Function Components(ByVal n As Nts.Geometry) As IEnumerable(Of Nts.Geometry)
            For i = 0 To n.NumGeometries - 1
                Dim g = n.GetGeometryN(i)
                If TypeOf g Is Nts.GeometryCollection AndAlso g IsNot n Then
                    For Each s In Components(g)
                        Yield s
                    Next
                ElseIf Not g.IsEmpty Then
                    Yield g
                End If
            Next
        End Function

        Friend Function MergeLines(ByVal n As Nts.Geometry) As List(Of Nts.LineString)
            Dim merger As New NetTopologySuite.Operation.Linemerge.LineMerger()
            For Each g In Components(n)
                If TypeOf g Is Nts.LineString Then merger.Add(g)
            Next
            Return merger.GetMergedLineStrings().Cast(Of Nts.LineString)().ToList()
        End Function

        ''' <summary>An NTS result as a stand-in geometry of the wanted type.</summary>
        Friend Function FromNts(ByVal n As Nts.Geometry, ByVal wanted As esriGeometryType, ByVal sr As ISpatialReference) As IGeometry
            Dim result As GeometryBase
            Select Case wanted
                Case esriGeometryType.esriGeometryPoint
                    Dim p As New PointClass()
                    If Not n.IsEmpty Then p.PutCoords(n.Coordinate.X, n.Coordinate.Y)
                    result = p
                Case esriGeometryType.esriGeometryMultipoint
                    Dim mp As New MultipointClass()
                    For Each g In Components(n)
                        If TypeOf g Is Nts.Point Then mp.Coords.Add(g.Coordinate.Copy())
                    Next
                    result = mp
                Case esriGeometryType.esriGeometryPolyline, esriGeometryType.esriGeometryPath, esriGeometryType.esriGeometryLine, esriGeometryType.esriGeometryRing
                    Dim pl As New PolylineClass()
                    For Each ls In MergeLines(n)
                        pl.Parts.Add(ls.Coordinates.ToList())
                    Next
                    For Each g In Components(n)
                        Dim poly = TryCast(g, Nts.Polygon)
                        If poly Is Nothing Then Continue For
                        pl.Parts.Add(poly.Shell.Coordinates.ToList())
                        For Each h In poly.Holes
                            pl.Parts.Add(h.Coordinates.ToList())
                        Next
                    Next
                    result = pl
                Case esriGeometryType.esriGeometryPolygon, esriGeometryType.esriGeometryEnvelope
                    Dim pg As New PolygonClass()
                    For Each g In Components(n)
                        Dim poly = TryCast(g, Nts.Polygon)
                        If poly Is Nothing Then Continue For
                        Dim shell = poly.Shell.Coordinates.ToList()
                        If NetTopologySuite.Algorithm.Orientation.IsCCW(shell.ToArray()) Then shell.Reverse()
                        pg.Parts.Add(shell)
                        For Each h In poly.Holes
                            Dim hole = h.Coordinates.ToList()
                            If Not NetTopologySuite.Algorithm.Orientation.IsCCW(hole.ToArray()) Then hole.Reverse()
                            pg.Parts.Add(hole)
                        Next
                    Next
                    result = pg
                Case Else
                    Dim bag As New GeometryBagClass()
                    For Each g In Components(n)
                        Dim kind = If(TypeOf g Is Nts.Point, esriGeometryType.esriGeometryPoint,
                                   If(TypeOf g Is Nts.Polygon, esriGeometryType.esriGeometryPolygon, esriGeometryType.esriGeometryPolyline))
                        bag.AddGeometries(1, FromNts(g, kind, sr))
                    Next
                    result = bag
            End Select
            result.SpatialReference = sr
            Return result
        End Function
    End Module
#End Region

#Region "Spatial references"
    ''' <summary>Common base of the stand-in coordinate systems.</summary>
    Public MustInherit Class SpatialReferenceBase
        Implements ISpatialReference3, ISpatialReferenceResolution, ISpatialReferenceTolerance, IControlPrecision2, IClone

        Protected mName As String = "Unknown"
        Protected mFactoryCode As Integer
        Friend XYResolution As Double = Double.NaN
        Friend XYTolerance As Double = Double.NaN
        Friend HasDomain As Boolean

        Public ReadOnly Property Name As String Implements ISpatialReferenceInfo.Name
            Get
                Return mName
            End Get
        End Property

        Public ReadOnly Property FactoryCode As Integer Implements ISpatialReferenceInfo.FactoryCode
            Get
                Return mFactoryCode
            End Get
        End Property

        Public Property IsHighPrecision As Boolean = True Implements IControlPrecision2.IsHighPrecision

        Public Sub Changed() Implements ISpatialReference.Changed
        End Sub

        Public Function Clone() As IClone Implements IClone.Clone
            Dim c = CType(MemberwiseClone(), SpatialReferenceBase)
            c.CopyParts()
            Return c
        End Function

        ''' <summary>Gives a memberwise copy its own lists.</summary>
        Friend Overridable Sub CopyParts()
        End Sub

        ''' <summary>The same coordinate system (precision and domain are not compared).</summary>
        Public Function IsEqual(ByVal other As IClone) As Boolean Implements IClone.IsEqual
            Return SpatialReferences.AreEqual(Me, TryCast(other, ISpatialReference))
        End Function

        ''' <summary>Size of one coordinate unit in meters (degrees taken at the equator).</summary>
        Friend Overridable ReadOnly Property UnitMeters As Double
            Get
                Return 1.0
            End Get
        End Property

        ''' <summary>Well-known text for ProjNET; Nothing where the system is unknown.</summary>
        Friend MustOverride Function ToWkt() As String

        ''' <summary>
        ''' Only a flag is raised here; no XY domain extent is computed or kept, whereas ArcObjects
        ''' sets the domain to the horizon of the coordinate system.
        ''' </summary>
        Public Sub ConstructFromHorizon() Implements ISpatialReferenceResolution.ConstructFromHorizon
            HasDomain = True
        End Sub

        Public Sub SetDefaultXYResolution() Implements ISpatialReferenceResolution.SetDefaultXYResolution
            XYResolution = 0.0001 / UnitMeters
        End Sub

        ''' <summary>
        ''' No Z or M resolution is stored, so this method and the next do nothing, whereas
        ''' ArcObjects sets default Z and M resolutions.
        ''' </summary>
        Public Sub SetDefaultZResolution() Implements ISpatialReferenceResolution.SetDefaultZResolution
        End Sub

        Public Sub SetDefaultMResolution() Implements ISpatialReferenceResolution.SetDefaultMResolution
        End Sub

        Public Sub SetDefaultXYTolerance() Implements ISpatialReferenceTolerance.SetDefaultXYTolerance
            XYTolerance = 0.001 / UnitMeters
        End Sub

        ''' <summary>
        ''' No Z or M tolerance is stored, so this method and the next do nothing, whereas
        ''' ArcObjects sets default Z and M tolerances.
        ''' </summary>
        Public Sub SetDefaultZTolerance() Implements ISpatialReferenceTolerance.SetDefaultZTolerance
        End Sub

        Public Sub SetDefaultMTolerance() Implements ISpatialReferenceTolerance.SetDefaultMTolerance
        End Sub
    End Class

    Public Class GeographicCoordinateSystemClass
        Inherits SpatialReferenceBase
        Implements IGeographicCoordinateSystem2

        Private ReadOnly mDatum As DatumInfo

        Friend Sub New(ByVal code As Integer, ByVal name As String, ByVal datum As DatumInfo)
            mFactoryCode = code
            mName = name
            mDatum = datum
        End Sub

        Public ReadOnly Property Datum As IDatum Implements IGeographicCoordinateSystem.Datum
            Get
                Return mDatum
            End Get
        End Property

        Public ReadOnly Property CoordinateUnit As IAngularUnit Implements IGeographicCoordinateSystem.CoordinateUnit
            Get
                Return New AngularUnitInfo(9102, "Degree")
            End Get
        End Property

        Public ReadOnly Property PrimeMeridian As IPrimeMeridian Implements IGeographicCoordinateSystem.PrimeMeridian
            Get
                Return New PrimeMeridianInfo(8901, "Greenwich")
            End Get
        End Property

        Friend Overrides ReadOnly Property UnitMeters As Double
            Get
                Return Math.PI * 6378137.0 / 180
            End Get
        End Property

        Friend Overrides Function ToWkt() As String
            Return "GEOGCS[""" & mName & """," & mDatum.ToWkt() & ",PRIMEM[""Greenwich"",0],UNIT[""Degree"",0.0174532925199433]]"
        End Function
    End Class

    Public Class ProjectedCoordinateSystemClass
        Inherits SpatialReferenceBase
        Implements IProjectedCoordinateSystem4, IProjectedCoordinateSystemEdit

        Private mGcs As IGeographicCoordinateSystem
        Private mUnit As ILinearUnit
        Private mProjection As IProjection
        Private mParameters As New List(Of IParameter)

        Friend Sub Init(ByVal code As Integer, ByVal name As String, ByVal gcs As IGeographicCoordinateSystem, ByVal unit As ILinearUnit, ByVal projection As IProjection, ByVal parameters As IEnumerable(Of IParameter))
            mFactoryCode = code
            mName = name
            mGcs = gcs
            mUnit = unit
            mProjection = projection
            mParameters = parameters.Select(Function(p) CType(New ParameterInfo(p.FactoryCode, p.Name, p.Value), IParameter)).ToList()
        End Sub

        Friend Overrides Sub CopyParts()
            mParameters = mParameters.Select(Function(p) CType(New ParameterInfo(p.FactoryCode, p.Name, p.Value), IParameter)).ToList()
        End Sub

        Public Sub Define(ByVal Name As String, ByVal [Alias] As String, ByVal abbreviation As String, ByVal remarks As String, ByVal usage As String, ByVal GeographicCoordinateSystem As IGeographicCoordinateSystem, ByVal projectedUnit As ILinearUnit, ByVal Projection As IProjection, ByVal parameters As IParameter()) Implements IProjectedCoordinateSystemEdit.Define
            Init(0, Name, GeographicCoordinateSystem, projectedUnit, Projection, parameters.Where(Function(p) p IsNot Nothing))
        End Sub

        Private Function Parameter(ByVal parameterName As String) As Double
            For Each p In mParameters
                If String.Equals(p.Name, parameterName, StringComparison.OrdinalIgnoreCase) Then Return p.Value
            Next
            Throw New InvalidOperationException("The projection " & mProjection.Name & " has no parameter " & parameterName & ".")
        End Function

        Public ReadOnly Property CoordinateUnit As ILinearUnit Implements IProjectedCoordinateSystem.CoordinateUnit
            Get
                Return mUnit
            End Get
        End Property

        Public ReadOnly Property GeographicCoordinateSystem As IGeographicCoordinateSystem Implements IProjectedCoordinateSystem.GeographicCoordinateSystem
            Get
                Return mGcs
            End Get
        End Property

        Public ReadOnly Property Projection As IProjection Implements IProjectedCoordinateSystem.Projection
            Get
                Return mProjection
            End Get
        End Property

        Public ReadOnly Property FalseEasting As Double Implements IProjectedCoordinateSystem.FalseEasting
            Get
                Return Parameter("False_Easting")
            End Get
        End Property

        Public ReadOnly Property FalseNorthing As Double Implements IProjectedCoordinateSystem.FalseNorthing
            Get
                Return Parameter("False_Northing")
            End Get
        End Property

        Public ReadOnly Property LatitudeOfOrigin As Double Implements IProjectedCoordinateSystem.LatitudeOfOrigin
            Get
                Return Parameter("Latitude_Of_Origin")
            End Get
        End Property

        Public ReadOnly Property ScaleFactor As Double Implements IProjectedCoordinateSystem.ScaleFactor
            Get
                Return Parameter("Scale_Factor")
            End Get
        End Property

        Public ReadOnly Property StandardParallel1 As Double Implements IProjectedCoordinateSystem.StandardParallel1
            Get
                Return Parameter("Standard_Parallel_1")
            End Get
        End Property

        Public ReadOnly Property StandardParallel2 As Double Implements IProjectedCoordinateSystem.StandardParallel2
            Get
                Return Parameter("Standard_Parallel_2")
            End Get
        End Property

        Public Function GetCentralLongitude() As Double Implements IProjectedCoordinateSystem.GetCentralLongitude
            Return Parameter("Central_Meridian")
        End Function

        Friend Overrides ReadOnly Property UnitMeters As Double
            Get
                Return If(mUnit Is Nothing, 1.0, mUnit.MetersPerUnit)
            End Get
        End Property

        Friend Overrides Function ToWkt() As String
            Dim gcs = TryCast(mGcs, SpatialReferenceBase)
            If gcs Is Nothing OrElse mProjection Is Nothing Then Return Nothing
            Dim projName = If(mProjection.FactoryCode = esriSRProjectionType.esriSRProjection_Albers, "Albers_Conic_Equal_Area", mProjection.Name)
            Dim sb As New Text.StringBuilder()
            sb.Append("PROJCS[""").Append(mName).Append(""",").Append(gcs.ToWkt())
            sb.Append(",PROJECTION[""").Append(projName).Append("""]")
            For Each p In mParameters
                sb.Append(",PARAMETER[""").Append(p.Name).Append(""",").Append(p.Value.ToString("R", CultureInfo.InvariantCulture)).Append("]")
            Next
            sb.Append(",UNIT[""").Append(mUnit.Name).Append(""",").Append(mUnit.MetersPerUnit.ToString("R", CultureInfo.InvariantCulture)).Append("]]")
            Return sb.ToString()
        End Function
    End Class

    Public Class ProjectedCoordinateSystem
        Inherits ProjectedCoordinateSystemClass
    End Class

    Public Class UnknownCoordinateSystemClass
        Inherits SpatialReferenceBase
        Implements IUnknownCoordinateSystem

        Friend Overrides Function ToWkt() As String
            Return Nothing
        End Function
    End Class

    Friend MustInherit Class SpatialReferenceInfoBase
        Implements ISpatialReferenceInfo

        Private ReadOnly mCode As Integer
        Private ReadOnly mName As String

        Protected Sub New(ByVal code As Integer, ByVal name As String)
            mCode = code
            mName = name
        End Sub

        Public ReadOnly Property Name As String Implements ISpatialReferenceInfo.Name
            Get
                Return mName
            End Get
        End Property

        Public ReadOnly Property FactoryCode As Integer Implements ISpatialReferenceInfo.FactoryCode
            Get
                Return mCode
            End Get
        End Property
    End Class

    Friend Class SpheroidInfo
        Inherits SpatialReferenceInfoBase
        Implements ISpheroid
        Friend ReadOnly SemiMajorAxis As Double, InverseFlattening As Double

        Friend Sub New(ByVal code As Integer, ByVal name As String, ByVal a As Double, ByVal invF As Double)
            MyBase.New(code, name)
            SemiMajorAxis = a
            InverseFlattening = invF
        End Sub
    End Class

    Friend Class DatumInfo
        Inherits SpatialReferenceInfoBase
        Implements IDatum
        Private ReadOnly mSpheroid As SpheroidInfo
        Private ReadOnly mToWgs84 As Double()

        Friend Sub New(ByVal code As Integer, ByVal name As String, ByVal spheroid As SpheroidInfo, ByVal toWgs84 As Double())
            MyBase.New(code, name)
            mSpheroid = spheroid
            mToWgs84 = toWgs84
        End Sub

        Public ReadOnly Property Spheroid As ISpheroid Implements IDatum.Spheroid
            Get
                Return mSpheroid
            End Get
        End Property

        Friend Function ToWkt() As String
            Dim inv = CultureInfo.InvariantCulture
            Return String.Format(inv, "DATUM[""{0}"",SPHEROID[""{1}"",{2:R},{3:R}],TOWGS84[{4:R},{5:R},{6:R},0,0,0,0]]",
                                 Name, mSpheroid.Name, mSpheroid.SemiMajorAxis, mSpheroid.InverseFlattening, mToWgs84(0), mToWgs84(1), mToWgs84(2))
        End Function
    End Class

    Friend Class LinearUnitInfo
        Inherits SpatialReferenceInfoBase
        Implements ILinearUnit
        Private ReadOnly mMeters As Double

        Friend Sub New(ByVal code As Integer, ByVal name As String, ByVal meters As Double)
            MyBase.New(code, name)
            mMeters = meters
        End Sub

        Public ReadOnly Property MetersPerUnit As Double Implements ILinearUnit.MetersPerUnit
            Get
                Return mMeters
            End Get
        End Property
    End Class

    Friend Class AngularUnitInfo
        Inherits SpatialReferenceInfoBase
        Implements IAngularUnit
        Friend Sub New(ByVal code As Integer, ByVal name As String)
            MyBase.New(code, name)
        End Sub
    End Class

    Friend Class PrimeMeridianInfo
        Inherits SpatialReferenceInfoBase
        Implements IPrimeMeridian
        Friend Sub New(ByVal code As Integer, ByVal name As String)
            MyBase.New(code, name)
        End Sub
    End Class

    Friend Class ParameterInfo
        Inherits SpatialReferenceInfoBase
        Implements IParameter

        Friend Sub New(ByVal code As Integer, ByVal name As String, ByVal value As Double)
            MyBase.New(code, name)
            Me.Value = value
        End Sub

        Public Property Value As Double Implements IParameter.Value
    End Class

    Friend Class ProjectionInfo
        Inherits SpatialReferenceInfoBase
        Implements IProjectionGEN
        Private ReadOnly mDefaults As (Name As String, Value As Double)()

        Friend Sub New(ByVal code As Integer, ByVal name As String, ByVal defaults As (String, Double)())
            MyBase.New(code, name)
            mDefaults = defaults
        End Sub

        Public Function GetDefaultParameters() As IParameter() Implements IProjectionGEN.GetDefaultParameters
            ' Each parameter's factory code is its position in the defaults list (0, 1, 2, ...),
            ' not the parameter type code that ArcObjects gives, so callers should find parameters
            ' by name.
            Return mDefaults.Select(Function(d, i) CType(New ParameterInfo(i, d.Name, d.Value), IParameter)).ToArray()
        End Function
    End Class

    Friend Class GeoTransformationInfo
        Inherits SpatialReferenceInfoBase
        Implements IGeocentricTranslation
        Friend Sub New(ByVal code As Integer, ByVal name As String)
            MyBase.New(code, name)
        End Sub
    End Class

    Public Class SpatialReferenceEnvironmentClass
        Implements ISpatialReferenceFactory2

        Public Function CreateGeographicCoordinateSystem(ByVal gcsType As Integer) As IGeographicCoordinateSystem Implements ISpatialReferenceFactory.CreateGeographicCoordinateSystem
            Return SpatialReferences.Geographic(gcsType)
        End Function

        Public Function CreateProjectedCoordinateSystem(ByVal pcsType As Integer) As IProjectedCoordinateSystem Implements ISpatialReferenceFactory.CreateProjectedCoordinateSystem
            Return SpatialReferences.Projected(pcsType)
        End Function

        ''' <summary>
        ''' Only the NAD 1927 to WGS 1984 (4) code is known, and any other code throws. The object
        ''' returned carries nothing beyond its code and name, since ProjectEx never reads it.
        ''' </summary>
        Public Function CreateGeoTransformation(ByVal gtType As Integer) As IGeoTransformation Implements ISpatialReferenceFactory.CreateGeoTransformation
            If gtType = esriSRGeoTransformationType.esriSRGeoTransformation_NAD1927_To_WGS1984_4 Then
                Return New GeoTransformationInfo(gtType, "NAD_1927_To_WGS_1984_4")
            End If
            Throw New ArgumentException("Unknown geographic transformation code " & gtType)
        End Function

        Public Function CreateProjection(ByVal projectionType As Integer) As IProjection Implements ISpatialReferenceFactory2.CreateProjection
            Return SpatialReferences.Projection(projectionType)
        End Function

        Public Function CreateUnit(ByVal unitType As Integer) As IUnit Implements ISpatialReferenceFactory2.CreateUnit
            Return SpatialReferences.Unit(unitType)
        End Function
    End Class

    Public Class SpatialReferenceEnvironment
        Inherits SpatialReferenceEnvironmentClass
    End Class

    ''' <summary>The coordinate systems known by factory code, and projection on ProjNET.</summary>
    Friend Module SpatialReferences
        Private ReadOnly Wgs84Datum As New DatumInfo(6326, "D_WGS_1984", New SpheroidInfo(7030, "WGS_1984", 6378137.0, 298.257223563), {0.0, 0.0, 0.0})
        Private ReadOnly Nad27Datum As New DatumInfo(6267, "D_North_American_1927", New SpheroidInfo(7008, "Clarke_1866", 6378206.4, 294.9786982), {-8.0, 160.0, 176.0})
        Private ReadOnly Nad83Datum As New DatumInfo(6269, "D_North_American_1983", New SpheroidInfo(7019, "GRS_1980", 6378137.0, 298.257222101), {0.0, 0.0, 0.0})
        Private ReadOnly TransformCache As New Dictionary(Of String, ProjNet.CoordinateSystems.Transformations.ICoordinateTransformation)

        ''' <summary>
        ''' Only the WGS 1984, NAD 1927 and NAD 1983 geographic systems can be created; any other
        ''' code throws ArgumentException, whereas ArcObjects creates any system in its catalogue.
        ''' </summary>
        Friend Function Geographic(ByVal code As Integer) As IGeographicCoordinateSystem
            Select Case code
                Case 4326 : Return New GeographicCoordinateSystemClass(4326, "GCS_WGS_1984", Wgs84Datum)
                Case 4267 : Return New GeographicCoordinateSystemClass(4267, "GCS_North_American_1927", Nad27Datum)
                Case 4269 : Return New GeographicCoordinateSystemClass(4269, "GCS_North_American_1983", Nad83Datum)
            End Select
            Throw New ArgumentException("Unknown geographic coordinate system code " & code)
        End Function

        ''' <summary>
        ''' Only UTM zones can be created: WGS 1984 north (32601 to 32660) and south (32701 to
        ''' 32760), NAD 1983 zones 1 to 23, and NAD 1927 zones 3 to 22. Any other code throws,
        ''' whereas ArcObjects knows many more projected systems. For example, 26913 gives zone 13
        ''' on NAD 1983, with a central meridian of -183 + 6 × 13 = -105 and a false northing of 0.
        ''' </summary>
        Friend Function Projected(ByVal code As Integer) As IProjectedCoordinateSystem
            Dim zone As Integer, south = False, gcsCode As Integer, prefix As String
            If code > 32600 AndAlso code <= 32660 Then
                zone = code - 32600 : gcsCode = 4326 : prefix = "WGS_1984"
            ElseIf code > 32700 AndAlso code <= 32760 Then
                zone = code - 32700 : gcsCode = 4326 : prefix = "WGS_1984" : south = True
            ElseIf code > 26900 AndAlso code <= 26923 Then
                zone = code - 26900 : gcsCode = 4269 : prefix = "NAD_1983"
            ElseIf code >= 26703 AndAlso code <= 26722 Then
                zone = code - 26700 : gcsCode = 4267 : prefix = "NAD_1927"
            Else
                Throw New ArgumentException("Unknown projected coordinate system code " & code)
            End If
            Dim tm = Projection(43006)
            Dim values As New Dictionary(Of String, Double) From {
                {"False_Easting", 500000.0}, {"False_Northing", If(south, 10000000.0, 0.0)},
                {"Central_Meridian", -183.0 + 6 * zone}, {"Scale_Factor", 0.9996}, {"Latitude_Of_Origin", 0.0}}
            Dim pcs As New ProjectedCoordinateSystem()
            pcs.Init(code, prefix & "_UTM_Zone_" & zone & If(south, "S", "N"), Geographic(gcsCode), CType(Unit(9001), ILinearUnit), tm,
                     values.Select(Function(kv, i) CType(New ParameterInfo(i, kv.Key, kv.Value), IParameter)))
            Return pcs
        End Function

        ''' <summary>
        ''' Only Transverse Mercator (43006) and Albers are known; any other projection code throws,
        ''' whereas ArcObjects supplies many projections.
        ''' </summary>
        Friend Function Projection(ByVal code As Integer) As IProjection
            Select Case code
                Case 43006
                    Return New ProjectionInfo(code, "Transverse_Mercator", {("False_Easting", 0.0), ("False_Northing", 0.0), ("Central_Meridian", 0.0), ("Scale_Factor", 1.0), ("Latitude_Of_Origin", 0.0)})
                Case esriSRProjectionType.esriSRProjection_Albers
                    Return New ProjectionInfo(code, "Albers", {("False_Easting", 0.0), ("False_Northing", 0.0), ("Central_Meridian", 0.0), ("Standard_Parallel_1", 29.5), ("Standard_Parallel_2", 45.5), ("Latitude_Of_Origin", 0.0)})
            End Select
            Throw New ArgumentException("Unknown projection code " & code)
        End Function

        ''' <summary>
        ''' Only the meter, the international foot, the US survey foot and the degree are known; any
        ''' other unit code throws, whereas ArcObjects knows many more units.
        ''' </summary>
        Friend Function Unit(ByVal code As Integer) As IUnit
            Select Case code
                Case 9001 : Return New LinearUnitInfo(9001, "Meter", 1.0)
                Case 9002 : Return New LinearUnitInfo(9002, "Foot", 0.3048)
                Case 9003 : Return New LinearUnitInfo(9003, "Foot_US", 0.3048006096012192)
                Case 9102 : Return New AngularUnitInfo(9102, "Degree")
            End Select
            Throw New ArgumentException("Unknown unit code " & code)
        End Function

        ''' <summary>Two coordinate systems are equal when their definitions are; two unknown ones are equal too.</summary>
        Friend Function AreEqual(ByVal a As ISpatialReference, ByVal b As ISpatialReference) As Boolean
            If a Is b Then Return True
            Dim x = TryCast(a, SpatialReferenceBase), y = TryCast(b, SpatialReferenceBase)
            If x Is Nothing OrElse y Is Nothing Then Return False
            Dim wx = x.ToWkt(), wy = y.ToWkt()
            If wx Is Nothing OrElse wy Is Nothing Then Return wx Is Nothing AndAlso wy Is Nothing
            Return wx = wy
        End Function

        Friend Function IsKnown(ByVal sr As ISpatialReference) As Boolean
            Dim b = TryCast(sr, SpatialReferenceBase)
            Return b IsNot Nothing AndAlso b.ToWkt() IsNot Nothing
        End Function

        ''' <summary>A vertex mapping from one system to another; Nothing where none is needed or possible.</summary>
        Friend Function Transformer(ByVal fromSR As ISpatialReference, ByVal toSR As ISpatialReference) As Func(Of Nts.Coordinate, Nts.Coordinate)
            If Not IsKnown(fromSR) OrElse Not IsKnown(toSR) Then Return Nothing
            Dim a = CType(fromSR, SpatialReferenceBase).ToWkt(), b = CType(toSR, SpatialReferenceBase).ToWkt()
            If a = b Then Return Nothing
            Dim t As ProjNet.CoordinateSystems.Transformations.ICoordinateTransformation = Nothing
            SyncLock TransformCache
                If Not TransformCache.TryGetValue(a & "|" & b, t) Then
                    Dim csf As New ProjNet.CoordinateSystems.CoordinateSystemFactory()
                    t = New ProjNet.CoordinateSystems.Transformations.CoordinateTransformationFactory().CreateFromCoordinateSystems(csf.CreateFromWkt(a), csf.CreateFromWkt(b))
                    TransformCache(a & "|" & b) = t
                End If
            End SyncLock
            Dim mt = t.MathTransform
            Return Function(c)
                       Dim r = mt.Transform(New Double() {c.X, c.Y})
                       Return New Nts.Coordinate(r(0), r(1))
                   End Function
        End Function
    End Module
#End Region

End Namespace
