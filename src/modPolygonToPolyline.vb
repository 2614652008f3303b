' Turns a fire perimeter polygon into line features in a sector layer. FirePerimeterToSector
' writes the polygon's whole boundary as one feature. FirePerimeterToSectorSet writes one feature
' per boundary part and returns them together in a set. Both initialize subtype defaults and link
' each new feature to the perimeter through its PerimeterID field. On failure, both log the error
' and return Nothing.
Option Compare Text
Option Explicit On

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto

Module modPolygonToPolyline
    Public Function FirePerimeterToSector(ByRef pPerimFeature As IFeature, _
                                        ByRef pSectorLyr As IFeatureLayer) As IFeature

        Try

            Dim pSectorClass As IFeatureClass
            Dim iPerimeterIDFld As Integer
            Dim pSectorFeat As IFeature
            Dim pSectorBoundary As IGeometry
            Dim pRowSub As IRowSubtypes
            Dim pTopoOp As ITopologicalOperator

            pSectorClass = pSectorLyr.FeatureClass
            pSectorFeat = pSectorClass.CreateFeature

            pTopoOp = pPerimFeature.Shape
            ' The boundary of a polygon is a polyline, so all of its rings stay together in this
            ' single sector feature.
            pSectorBoundary = pTopoOp.Boundary

            pSectorFeat.Shape = pSectorBoundary

            pRowSub = pSectorFeat
            ' Defaults are applied after the shape is set but before PerimeterID is written, so
            ' they cannot overwrite the link.
            pRowSub.InitDefaultValues()

            iPerimeterIDFld = pSectorClass.FindField("PerimeterID")
            pSectorFeat.Value(iPerimeterIDFld) = pPerimFeature.OID

            pSectorFeat.Store()

            Return pSectorFeat

        Catch ex As System.Exception
            LogError(ex.ToString)
            Return Nothing

        End Try

    End Function

    Public Function FirePerimeterToSectorSet(ByRef pPerimFeature As IFeature, _
                                        ByRef pSectorLyr As IFeatureLayer) As ISet


        Try

            Dim pTopoOp As ITopologicalOperator
            Dim pGeometry As IGeometry
            Dim pPerimGeoColl As IGeometryCollection
            Dim pSectorFeat As IFeature
            Dim pSectorBoundary As IPolyline
            Dim pSectorBoundaryGeoColl As IGeometryCollection
            Dim pRowSub As IRowSubtypes
            Dim pSectorClass As IFeatureClass
            Dim iGeomCntr As Integer
            Dim pSectorSet As ISet
            Dim iPerimIDFld As Integer

            pTopoOp = pPerimFeature.Shape
            pGeometry = pTopoOp.Boundary

            pPerimGeoColl = pGeometry

            pSectorSet = Nothing

            pSectorClass = pSectorLyr.FeatureClass
            EnableLargeFeatureEditing(pSectorClass)
            pSectorSet = New SetClass
            iPerimIDFld = pSectorClass.FindField("PerimeterID")

            'For each boundary in the set, create a new feature

            For iGeomCntr = 0 To pPerimGeoColl.GeometryCount - 1

                pSectorBoundary = New PolylineClass

                pSectorBoundary.SetEmpty()
                pSectorBoundaryGeoColl = pSectorBoundary

                ' Each boundary part, one path per ring, goes into its own polyline. A polygon
                ' with an outer ring and one hole therefore gives two sector features.
                pSectorBoundaryGeoColl.AddGeometries(1, pPerimGeoColl.Geometry(iGeomCntr))

                pSectorFeat = pSectorClass.CreateFeature

                With pSectorFeat

                    .Shape = pSectorBoundary

                    pRowSub = pSectorFeat
                    pRowSub.InitDefaultValues()

                    ' The link is written only when the field exists, because FindField returns -1
                    ' when it does not.
                    If Not iPerimIDFld = -1 Then .Value(iPerimIDFld) = pPerimFeature.OID

                    .Store()

                    pSectorSet.Add(pSectorFeat)

                End With

            Next iGeomCntr

            RecalculateSpatialIndices()

            Return pSectorSet

        Catch ex As System.Exception
            ' Features stored before the failure stay in the class even though Nothing is
            ' returned.
            LogError(ex.ToString)
            Return Nothing

        End Try

    End Function
End Module
