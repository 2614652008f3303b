' Computes a point feature's coordinates in both a projected and a latitude/longitude form. For
' projected data, the stored X/Y are used directly and latitude/longitude come from
' modAutoUpdateUtil.GetLatLon. For geographic data, the stored coordinates are longitude/latitude
' and the projected values come from ConvertToAlbers. The results are held in fields that
' clsAutoUpdateMeasures reads through the properties after calling UpdateFeature.
Option Compare Text
Option Explicit On

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry

Friend Class clsAutoUpdatePoints

    ''' <summary>
    ''' ProjectedX/Y are in the layer's own projection for projected data but in the Albers
    ''' projection for geographic data.
    ''' </summary>
    Private m_dProjectedX As Double
    Private m_dProjectedY As Double

    Private m_dLongitude As Double
    Private m_dLatitude As Double

    Friend ReadOnly Property ProjectedX() As Double
        Get
            Return m_dProjectedX
        End Get
    End Property
    Friend ReadOnly Property ProjectedY() As Double
        Get
            Return m_dProjectedY
        End Get
    End Property
    Friend ReadOnly Property Latitude() As Double
        Get
            Return m_dLatitude
        End Get
    End Property
    Friend ReadOnly Property Longitude() As Double
        Get
            Return m_dLongitude
        End Get
    End Property

    Friend Sub UpdateFeature(ByRef pFeat As IFeature)
        Try
            Dim pFeatClass As IFeatureClass
            Dim pGeoDataset As IGeoDataset
            Dim pSpatRef As ISpatialReference
            Dim pPoint As IPoint
            Dim pGeom As IGeometry
            Dim pPtAlbers As IPoint
            'get the spatial ref
            pFeatClass = pFeat.Class
            pGeoDataset = pFeatClass
            pSpatRef = pGeoDataset.SpatialReference
            pPoint = pFeat.ShapeCopy

            'check if it is latlong or projected
            If TypeOf pSpatRef Is IProjectedCoordinateSystem Then
                'x and y
                pPoint.QueryCoords(m_dProjectedX, m_dProjectedY)
                ' Latitude and longitude are derived from the same point whose projected
                ' coordinates were just read.
                modAutoUpdateUtil.GetLatLon(pPoint, m_dLatitude, m_dLongitude)
            ElseIf TypeOf pSpatRef Is IGeographicCoordinateSystem Then
                'long and lat
                pPoint.QueryCoords(m_dLongitude, m_dLatitude)
                pGeom = modAutoUpdateUtil.ConvertToAlbers(pFeat.ShapeCopy)
                pPtAlbers = pGeom
                m_dProjectedX = pPtAlbers.X
                m_dProjectedY = pPtAlbers.Y
            ElseIf TypeOf pSpatRef Is IUnknownCoordinateSystem Then
                ' An unknown coordinate system leaves all four values at 0.
                MsgBox("This is a unknown coordinate system.")
            End If
        Catch ex As Exception
            ' Logged and swallowed, so the caller still reads whatever values were set before the
            ' failure.
            LogError(ex.ToString)
        End Try
    End Sub
End Class
