' Converts a single latitude/longitude pair between the NAD 1927 and WGS 1984 geographic
' coordinate systems, or from WGS 1984 into a projected coordinate system chosen by a factory
' code. Every function follows the same path: it builds a new Point with X as longitude and Y as
' latitude, attaches the source spatial reference, then projects the point in place. When the
' datum changes, it passes the predefined NAD 1927 to WGS 1984 geographic transformation, forward
' or in reverse. No state is shared between calls, because each call builds its own factory
' objects. Any failure is logged and Nothing is returned, so callers must check for it.
Option Compare Text

Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.GeoDatabaseDistributed
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports System
Imports System.Math
Imports System.Runtime.InteropServices.Marshal

Module modDatumTransformation

    ''' <summary>
    ''' The ByRef arguments are only read and are never written back. PutCoords takes longitude
    ''' first because X is the east-west axis; for example, dLat 35.5 and dLon -97.2 become X -97.2
    ''' and Y 35.5.
    ''' </summary>
    Friend Function NAD27toWGS84_2(ByRef dLat As Double, ByRef dLon As Double) As IPoint
        Try
            'Create Point Geometry
            Dim PointGeo As IGeometry2
            Dim point As IPoint
            point = New Point
            Dim spatialReferenceFactory As ISpatialReferenceFactory
            spatialReferenceFactory = New SpatialReferenceEnvironment
            'Create Coordinate Systems for projection
            Dim projCoordSys As ISpatialReference
            projCoordSys = spatialReferenceFactory.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_NAD1927)
            point.SpatialReference = projCoordSys
            point.PutCoords(dLon, dLat)
            Dim geoCoordSys As ISpatialReference
            geoCoordSys = spatialReferenceFactory.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)
            'Get Transformation
            Dim GeoTransformation As IGeoTransformation
            ' The transformation is defined from NAD 1927 to WGS 1984, so ProjectEx below runs it
            ' in the forward direction.
            GeoTransformation = spatialReferenceFactory.CreateGeoTransformation(esriSRGeoTransformationType.esriSRGeoTransformation_NAD1927_To_WGS1984_4)

            PointGeo = point
            PointGeo.SpatialReference = projCoordSys
            ' ProjectEx changes the point in place, and PointGeo and point are the same object,
            ' which is why returning PointGeo yields the shifted coordinates. The trailing False
            ' and zeros turn off angular densification.
            PointGeo.ProjectEx(geoCoordSys, esriTransformDirection.esriTransformForward, GeoTransformation, False, 0.0, 0.0)

            Return PointGeo
        Catch ex As Exception
            ' Errors are logged rather than rethrown, and Nothing tells the caller that the
            ' conversion failed.
            LogError(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Performs the same NAD 1927 to WGS 1984 conversion as NAD27toWGS84_2, but reaches it through
    ''' ISpatialReferenceFactory2 with a separate factory for each object it creates.
    ''' </summary>
    Friend Function NAD27ToWGS84(ByRef dLat As Double, ByRef dLon As Double) As IPoint
        Try

            'Create Point Geometry
            Dim GeoPoint As IPoint
            GeoPoint = New Point
            GeoPoint.PutCoords(dLon, dLat)
            Dim PointGeo As IGeometry2
            PointGeo = GeoPoint

            'Get Transformation
            Dim GeoTrans As IGeocentricTranslation
            Dim spatialReferenceFact As ISpatialReferenceFactory2 = New SpatialReferenceEnvironment
            ' Assigning the result to an IGeocentricTranslation variable requires the created
            ' transformation to support that interface; otherwise the cast fails and the catch
            ' returns Nothing.
            GeoTrans = spatialReferenceFact.CreateGeoTransformation(esriSRGeoTransformationType.esriSRGeoTransformation_NAD1927_To_WGS1984_4)

            'Create Coordinate Systems for projection
            Dim projCoordSys As IGeographicCoordinateSystem
            Dim spatialReferenceFactory1 As ISpatialReferenceFactory2 = New SpatialReferenceEnvironment
            projCoordSys = spatialReferenceFactory1.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_NAD1927)
            Dim projCoordSys2 As ISpatialReference2 = projCoordSys
            GeoPoint.SpatialReference = projCoordSys2
            ' Changed notifies the spatial reference that it was modified. The Project call that
            ' follows targets the reference the point already carries, so the coordinates are
            ' still in NAD 1927 at this step.
            GeoPoint.SpatialReference.Changed()
            GeoPoint.Project(projCoordSys2)

            Dim geoCoordSys As IGeographicCoordinateSystem
            Dim spatialReferenceFactory2 As ISpatialReferenceFactory2 = New SpatialReferenceEnvironment
            geoCoordSys = spatialReferenceFactory2.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)
            Dim geoCoordSys2 As ISpatialReference2 = geoCoordSys
            ' The datum shift happens here, in place, on the same object that GeoPoint names, so
            ' GeoPoint is returned holding WGS 1984 coordinates.
            PointGeo.ProjectEx(geoCoordSys2, esriTransformDirection.esriTransformForward, GeoTrans, False, 0.0, 0.0)
            Return GeoPoint
        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Works in the opposite direction to NAD27ToWGS84: the point starts in WGS 1984 and ends in
    ''' NAD 1927.
    ''' </summary>
    Friend Function WGS84ToNAD27(ByRef dLat As Double, ByRef dLon As Double) As IPoint
        Try

            'Create Point Geometry
            Dim GeoPoint As IPoint
            GeoPoint = New Point
            GeoPoint.PutCoords(dLon, dLat)
            Dim PointGeo As IGeometry2
            PointGeo = GeoPoint

            'Get Transformation
            Dim GeoTrans As IGeocentricTranslation
            Dim spatialReferenceFact As ISpatialReferenceFactory2 = New SpatialReferenceEnvironment
            ' Only the NAD 1927 to WGS 1984 transformation is created. Running it in reverse at
            ' the ProjectEx call below gives the WGS 1984 to NAD 1927 shift.
            GeoTrans = spatialReferenceFact.CreateGeoTransformation(esriSRGeoTransformationType.esriSRGeoTransformation_NAD1927_To_WGS1984_4)

            'Create Coordinate Systems for projection
            Dim geoCoordSys As IGeographicCoordinateSystem
            Dim spatialReferenceFactory2 As ISpatialReferenceFactory2 = New SpatialReferenceEnvironment
            geoCoordSys = spatialReferenceFactory2.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)
            Dim geoCoordSys2 As ISpatialReference2 = geoCoordSys
            GeoPoint.SpatialReference = geoCoordSys2
            GeoPoint.SpatialReference.Changed()
            GeoPoint.Project(geoCoordSys2)

            Dim projCoordSys As IGeographicCoordinateSystem
            Dim spatialReferenceFactory1 As ISpatialReferenceFactory2 = New SpatialReferenceEnvironment
            projCoordSys = spatialReferenceFactory1.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_NAD1927)
            Dim projCoordSys2 As ISpatialReference2 = projCoordSys
            ' esriTransformReverse applies the transformation from its WGS 1984 side back to NAD
            ' 1927, and it modifies GeoPoint in place.
            PointGeo.ProjectEx(projCoordSys2, esriTransformDirection.esriTransformReverse, GeoTrans, False, 0.0, 0.0)

            Return GeoPoint
        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' lZoneCode is a projected coordinate system factory code that is passed straight to
    ''' CreateProjectedCoordinateSystem. A code the factory does not recognise makes it throw, and
    ''' the error is logged and Nothing is returned.
    ''' </summary>
    Friend Function WGS84toUTMWGS84(ByRef dLat As Double, ByRef dLon As Double, ByRef lZoneCode As Integer) As IPoint
        Try

            'Create Point Geometry
            Dim GeoPoint As IPoint
            GeoPoint = New Point
            GeoPoint.PutCoords(dLon, dLat)
            Dim PointGeo As IGeometry2
            PointGeo = GeoPoint

            'Create Coordinate Systems for projection
            Dim spatialReferenceFactory As ISpatialReferenceFactory2 = New SpatialReferenceEnvironment
            Dim geoCoordSys As IGeographicCoordinateSystem
            Dim spatialReferenceFactory2 As ISpatialReferenceFactory2 = New SpatialReferenceEnvironment
            geoCoordSys = spatialReferenceFactory2.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)
            Dim geoCoordSys2 As ISpatialReference2 = geoCoordSys
            GeoPoint.SpatialReference = geoCoordSys2
            GeoPoint.SpatialReference.Changed()
            GeoPoint.Project(geoCoordSys2)

            Dim spatialReferenceFactory1 As ISpatialReferenceFactory2 = New SpatialReferenceEnvironment
            Dim projCoordSys As IProjectedCoordinateSystem4
            ' CType throws if the created system does not support IProjectedCoordinateSystem4. The
            ' Project call below passes no geographic transformation, so no datum shift is applied
            ' and the point goes from WGS 1984 directly into the projected system's coordinates.
            projCoordSys = CType(spatialReferenceFactory1.CreateProjectedCoordinateSystem(lZoneCode), IProjectedCoordinateSystem4)
            Dim projCoordSys2 As ISpatialReference2 = CType(projCoordSys, ISpatialReference2)
            'Perform Projection
            PointGeo.Project(projCoordSys)

            Return GeoPoint
        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Works like WGS84toUTMWGS84, except that the final projection carries a datum shift. The
    ''' point starts in WGS 1984, and the NAD 1927 to WGS 1984 transformation is applied in reverse
    ''' on the way into the projected system named by lZoneCode.
    ''' </summary>
    Friend Function WGS84toUTMNAD27(ByRef dLat As Double, ByRef dLon As Double, ByRef lZoneCode As Integer) As IPoint
        Try

            'Create Point Geometry
            Dim GeoPoint As IPoint
            Dim PointGeo As IGeometry2
            GeoPoint = New Point
            GeoPoint.PutCoords(dLon, dLat)
            PointGeo = GeoPoint

            'Get Transformation
            Dim GeoTrans As IGeocentricTranslation
            Dim spatialReferenceFactory As ISpatialReferenceFactory2 = New SpatialReferenceEnvironment
            GeoTrans = spatialReferenceFactory.CreateGeoTransformation(esriSRGeoTransformationType.esriSRGeoTransformation_NAD1927_To_WGS1984_4)

            'Create Coordinate Systems for projection
            Dim geoCoordinate As IGeographicCoordinateSystem
            Dim spatialReferenceFactory1 As ISpatialReferenceFactory2 = New SpatialReferenceEnvironment
            geoCoordinate = spatialReferenceFactory1.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)
            Dim geoCoordSys2 As ISpatialReference2 = geoCoordinate
            GeoPoint.SpatialReference = geoCoordSys2
            GeoPoint.SpatialReference.Changed()
            GeoPoint.Project(geoCoordSys2)

            Dim spatialReferenceFactory2 As ISpatialReferenceFactory2 = New SpatialReferenceEnvironment
            Dim projCoordSys As IProjectedCoordinateSystem4
            ' The projected system comes from the caller's code, and ProjectEx below pairs it with
            ' the reverse transformation. If the code is not recognised or the cast fails,
            ' execution ends in the catch.
            projCoordSys = CType(spatialReferenceFactory2.CreateProjectedCoordinateSystem(lZoneCode), IProjectedCoordinateSystem4)
            Dim projCoordSys2 As ISpatialReference2 = CType(projCoordSys, ISpatialReference2)
            'Perform Projection
            PointGeo.ProjectEx(projCoordSys, esriTransformDirection.esriTransformReverse, GeoTrans, False, 0.0, 0.0)

            ' GeoPoint and PointGeo name the same object, so the projected coordinates are what is
            ' returned.
            Return GeoPoint
        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing
        End Try
    End Function

End Module
