' Computes a polyline feature's length in both meters and feet. UpdateFeature projects a copy of
' the shape through modAutoUpdateUtil.ConvertToAlbers. It reads the length in the linear unit that
' the projected result reports, then derives the other unit from a constant. clsAutoUpdateMeasures
' creates an instance, calls UpdateFeature and then reads LengthFeet and LengthMeters.
Option Compare Text
Option Explicit On

Imports System.Runtime.InteropServices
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

Friend Class clsAutoUpdateLines

    ''' <summary>
    ''' Both lengths keep their default of 0 when UpdateFeature does not reach an assignment:
    ''' unknown coordinate systems, a unit name other than "Meter" or "Feet", or an exception.
    ''' </summary>
    Private m_dLengthFeet As Double
    Private m_dLengthMeters As Double

    Private Const c_dMetersToFeet As Double = 3.2808399
    Private Const c_dFeetToMeters As Double = 0.3047999

    Friend ReadOnly Property LengthFeet() As Double
        Get
            Return m_dLengthFeet
        End Get
    End Property
    Friend ReadOnly Property LengthMeters() As Double
        Get
            Return m_dLengthMeters
        End Get
    End Property

    Friend Sub UpdateFeature(ByRef pFeat As IFeature)
        Try

            Dim pFeatClass As IFeatureClass
            Dim pGeoDataset As IGeoDataset
            Dim pSpatRef As ISpatialReference
            Dim pSpatRefInfo As ISpatialReferenceInfo
            Dim pGeom As IGeometry
            Dim pLine As IPolyline
            Dim pProjConSys As IProjectedCoordinateSystem2

            'calculate length in metric units
            pFeatClass = pFeat.Class
            pGeoDataset = pFeatClass
            pSpatRef = pGeoDataset.SpatialReference
            pSpatRefInfo = pSpatRef
            ' Projected and geographic data both go through the Albers conversion, so the length
            ' is measured in planar units rather than degrees.
            If TypeOf pSpatRef Is IProjectedCoordinateSystem Or TypeOf pSpatRef Is IGeographicCoordinateSystem Then
                pGeom = modAutoUpdateUtil.ConvertToAlbers(pFeat.ShapeCopy)
                pLine = pGeom
                pProjConSys = pLine.SpatialReference
                ' Option Compare Text makes this name test case-insensitive. For example, a 1000 m
                ' line gives LengthMeters 1000 and LengthFeet 1000 * 3.2808399 = 3280.8399.
                If pProjConSys.CoordinateUnit.Name = "Meter" Then
                    m_dLengthMeters = pLine.Length
                    m_dLengthFeet = pLine.Length * c_dMetersToFeet
                ElseIf pProjConSys.CoordinateUnit.Name = "Feet" Then
                    m_dLengthFeet = pLine.Length
                    m_dLengthMeters = pLine.Length * c_dFeetToMeters
                End If
            ElseIf TypeOf pSpatRef Is IUnknownCoordinateSystem Then
                MsgBox("This is a unknown coordinate system named " & pSpatRefInfo.Name)
            End If
        Catch ex As Exception
            ' The exception is logged and not rethrown, so the caller goes on to read whatever
            ' lengths are stored.
            LogError(ex.ToString)
        End Try
    End Sub

End Class
