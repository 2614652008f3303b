Option Compare Text

Module modProjectToFC
    ''' <summary>
    ''' Projects the geometry in place, and only when its spatial reference differs from that of the
    ''' feature class. A failure is logged and thrown again.
    ''' </summary>
    Public Sub ProjectGeomToFC(ByRef Geometry As ESRI.ArcGIS.Geometry.IGeometry, ByRef FeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass)

        Try

            Dim pFCClone As ESRI.ArcGIS.esriSystem.IClone
            Dim pGeoDataset As ESRI.ArcGIS.Geodatabase.IGeoDataset = FeatureClass

            pFCClone = pGeoDataset.SpatialReference

            Dim pGeomClone As ESRI.ArcGIS.esriSystem.IClone = Geometry.SpatialReference

            If Not pGeomClone.IsEqual(pFCClone) Then

                Geometry.Project(pGeoDataset.SpatialReference)

            End If

        Catch ex As System.Exception

            LogError(ex.ToString)
            Throw

        End Try

    End Sub

    Public Function CreateLatLongGCS() As ESRI.ArcGIS.Geometry.ISpatialReference

        Try

            Dim pGCS As ESRI.ArcGIS.Geometry.IGeographicCoordinateSystem
            Dim pSRFactory As ESRI.ArcGIS.Geometry.ISpatialReferenceFactory2 = New ESRI.ArcGIS.Geometry.SpatialReferenceEnvironmentClass

            ' Factory code 4326 selects a predefined geographic coordinate system, so results are
            ' in latitude/longitude degrees.
            pGCS = pSRFactory.CreateGeographicCoordinateSystem(4326)

            Return pGCS

        Catch ex As System.Exception

            LogError(ex.ToString)
            Return Nothing

        End Try

    End Function
End Module
