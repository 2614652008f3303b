' Joins loose polylines into closed shapes and converts them to polygons. ArePointsCoincident
' reports the endpoints that meet no other line, which shows where a border is still open.
' CreateClosedPolyline consumes a geometry collection: it grows one curve by repeatedly asking
' FindConnectedLine for a touching piece and merging that piece with UnionCurves, and it uses
' IsCurveClosed to decide whether an unfinished chain is kept. PolylineToPolygon copies the
' segments of such a line into a new polygon.
Option Compare Text

Imports System.Runtime.InteropServices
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

Module modPolylinesToPolygon
    Private mpPolyline As IPolyline

#Region "Close Open Border"
    ''' <summary>
    ''' Endpoints count as meeting only when their distance is exactly zero, with no tolerance. For
    ''' example, with lines A (0,0)-(1,0), B (1,0)-(1,1) and C (1,1)-(2,2), A's start and C's end
    ''' touch nothing, so the set holds (0,0) and (2,2). A closed ring of lines returns an empty
    ''' set.
    ''' </summary>
    Friend Function ArePointsCoincident(ByRef pGeomColl As IGeometryCollection) As ESRI.ArcGIS.esriSystem.ISet
        Try
            Dim bIsCurrent As Boolean
            Dim bIsFrom As Boolean
            Dim bIsCurrentTo As Boolean
            Dim bIsToPoint As Boolean
            Dim i As Short
            Dim j As Short
            Dim pGeomSet As ESRI.ArcGIS.esriSystem.ISet = Nothing
            pGeomSet = New ESRI.ArcGIS.esriSystem.Set
            Dim cLines As Collection
            Dim pEnumGeom As IEnumGeometry

            cLines = New Collection

            ' The collection must also support IEnumGeometry, as a geometry bag does. The lines
            ' are copied into a 1-based Collection so that the nested loops can index them.
            pEnumGeom = pGeomColl
            pEnumGeom.Reset()

            For i = 1 To pEnumGeom.Count
                cLines.Add(pEnumGeom.Next)
            Next

            pEnumGeom.Reset()
            'If the geometry collection only has one geometry then check the shape for coincident points
            If pEnumGeom.Count = 1 Then
                Dim pTestLine As IPolyline
                pTestLine = cLines(1)
                If pTestLine.FromPoint.X <> pTestLine.ToPoint.X Or pTestLine.FromPoint.Y <> pTestLine.ToPoint.Y Then
                    Dim pClone As ESRI.ArcGIS.esriSystem.IClone
                    pClone = pTestLine.FromPoint
                    Dim pTestFromPoint As IPoint
                    pTestFromPoint = pClone.Clone
                    pClone = pTestLine.ToPoint
                    Dim pTestToPoint As IPoint
                    pTestToPoint = pClone.Clone
                    pGeomSet.Add(pTestFromPoint)
                    pGeomSet.Add(pTestToPoint)
                End If

            Else
                ' Each line is compared with every other line, so the work grows with the square
                ' of the line count. Because i and j are Short, the collection is bounded at 32767
                ' lines.
                For i = 1 To cLines.Count
                    Dim pCurrentLine As IPolyline
                    pCurrentLine = cLines(i)
                    Dim pCurrentFromPoint As IPoint
                    Dim pCurrentToPoint As IPoint
                    pCurrentFromPoint = pCurrentLine.FromPoint
                    pCurrentToPoint = pCurrentLine.ToPoint

                    Dim pProxiFromPoint As IProximityOperator
                    pProxiFromPoint = pCurrentFromPoint

                    Dim pProxiToPoint As IProximityOperator
                    pProxiToPoint = pCurrentToPoint

                    Dim pTestLine As IPolyline
                    Dim pTestFromPoint As IPoint
                    Dim pTestToPoint As IPoint

                    For j = 1 To cLines.Count
                        pTestLine = cLines(j)
                        pTestFromPoint = pTestLine.FromPoint
                        pTestToPoint = pTestLine.ToPoint

                        ' bIsCurrent and bIsCurrentTo latch True once the current line's start or
                        ' end, respectively, meets either end of any other line.
                        If i <> j Then  'Not a match on itself

                            'Find if only one point coincides  - do this for FromPoint and ToPoint of current line
                            If pProxiFromPoint.ReturnDistance(pTestFromPoint) = 0.0 Then
                                bIsFrom = True
                                bIsCurrent = True
                            Else : bIsFrom = False
                            End If
                            If pProxiFromPoint.ReturnDistance(pTestToPoint) = 0.0 Then
                                bIsFrom = True
                                bIsCurrent = True
                            Else : bIsFrom = False
                            End If

                            If pProxiToPoint.ReturnDistance(pTestFromPoint) = 0.0 Then
                                bIsToPoint = True
                                bIsCurrentTo = True
                            Else : bIsToPoint = False
                            End If
                            If pProxiToPoint.ReturnDistance(pTestToPoint) = 0.0 Then
                                bIsToPoint = True
                                bIsCurrentTo = True
                            Else : bIsToPoint = False
                            End If
                        End If
                    Next

                    ' An end that met no other line is added to the set, and the flags are cleared
                    ' below so that the next line starts fresh.
                    If bIsCurrent = False Then
                        pGeomSet.Add(pCurrentFromPoint)
                    End If
                    If bIsCurrentTo = False Then
                        pGeomSet.Add(pCurrentToPoint)
                    End If
                    'Reset Bool
                    bIsFrom = False
                    bIsCurrent = False
                    bIsToPoint = False
                    bIsCurrentTo = False
                Next
            End If

            Return pGeomSet
        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The caller's collection is consumed: the first geometry becomes the start curve, and each
    ''' merged piece is removed. If the collection empties, the merged curve is returned without a
    ''' closure test. If a piece is left that touches nothing, the result is the curve when it
    ''' closes and Nothing otherwise.
    ''' </summary>
    Friend Function CreateClosedPolyline(ByRef pGeomColl As IGeometryCollection) As ESRI.ArcGIS.Geometry.IPolycurve
        Dim pTestCurve As IPolyline
        Dim bIsClosed As Boolean
        Dim bIsConnected As Boolean
        Dim lConnectedIndex As Integer
        Try
            pTestCurve = pGeomColl.Geometry(0)
            pGeomColl.RemoveGeometries(0, 1)

            Do While pGeomColl.GeometryCount <> 0
                ' Connection is tested only at the growing curve's FromPoint, against both ends of
                ' each remaining piece.
                bIsConnected = FindConnectedLine(pTestCurve, pGeomColl, lConnectedIndex)
                If Not bIsConnected = True Then
                    bIsClosed = IsCurveClosed(pTestCurve)

                    If bIsClosed Then
                        Exit Do
                    Else
                        pTestCurve = Nothing
                        Exit Do
                    End If
                Else
                    ' The union replaces the test curve and the piece is removed at the index that
                    ' was found, so each pass either shrinks the collection or exits the loop.
                    pTestCurve = UnionCurves(pTestCurve, pGeomColl.Geometry(lConnectedIndex))
                    pGeomColl.RemoveGeometries(lConnectedIndex, 1)
                End If
            Loop

            'Return Closed Curve
            Return pTestCurve

        Catch ex As Exception

            LogError(ex.ToString)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' finds the next connected line in geometry collection
    ''' </summary>
    ''' <param name="pTestCurve"></param>
    ''' <param name="pGeomCol"></param>
    ''' <param name="lConnectedIndex"></param>
    ''' <returns>The index in the geometry collection of connected segment</returns>
    ''' <remarks></remarks>
    Friend Function FindConnectedLine(ByRef pTestCurve As ICurve, ByRef pGeomCol As IGeometryCollection, ByRef lConnectedIndex As Object) As Boolean
        ' Returns True with lConnectedIndex set to the first matching zero-based index, or False
        ' with lConnectedIndex set to -1. IRelationalOperator.Equals compares the points spatially
        ' rather than as references. Because lConnectedIndex is an Object, an Integer argument is
        ' copied back on return, and an error returns Nothing, which converts to False.
        Try
            Dim pTestCurve2 As ICurve
            Dim bAnswer As Boolean
            Dim i As Integer
            Dim bIsConnected As Boolean

            bIsConnected = False
            lConnectedIndex = -1

            'Test From Point
            Dim pResultFromOp As IRelationalOperator
            pResultFromOp = pTestCurve.FromPoint

            For i = 0 To pGeomCol.GeometryCount - 1
                pTestCurve2 = pGeomCol.Geometry(i)

                bAnswer = pResultFromOp.Equals(pTestCurve2.FromPoint)
                If bAnswer Then
                    bIsConnected = True
                    lConnectedIndex = i
                    Exit For
                End If
                bAnswer = pResultFromOp.Equals(pTestCurve2.ToPoint)
                If bAnswer Then
                    bIsConnected = True
                    lConnectedIndex = i
                    Exit For
                End If
            Next

            pResultFromOp = Nothing
            pTestCurve2 = Nothing
            Return bIsConnected
        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' A curve is closed when its FromPoint spatially equals its ToPoint. An error is logged and
    ''' yields False.
    ''' </summary>
    Friend Function IsCurveClosed(ByRef pCurve As ICurve) As Boolean
        Try
            Dim bAnswer As Boolean = False

            'Test From/To Point
            Dim pResultOp As IRelationalOperator
            pResultOp = pCurve.FromPoint
            bAnswer = pResultOp.Equals(pCurve.ToPoint)

            pResultOp = Nothing

            Return bAnswer


        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Union comes from ITopologicalOperator, so pCurve must be a high-level geometry such as a
    ''' polyline, and the result is cast to ICurve.
    ''' </summary>
    Friend Function UnionCurves(ByRef pCurve As ICurve, ByRef pCurve2 As ICurve) As ESRI.ArcGIS.Geometry.ICurve
        Try
            Dim pUnionCurve As ICurve = Nothing
            Dim pTopoOp As ESRI.ArcGIS.Geometry.ITopologicalOperator
            pTopoOp = pCurve
            pUnionCurve = pTopoOp.Union(pCurve2)

            Return pUnionCurve
        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' Builds a polygon from the polyline's segments without altering their coordinates. An empty
    ''' polyline leaves SegArray with no element, so SegArray(0) throws and the function returns
    ''' Nothing.
    ''' </summary>
    Friend Function PolylineToPolygon(ByVal pPolyline As IPolyline) As IPolygon
        Try


            Dim pPolygon As IPolygon
            Dim pSC As ISegmentCollection
            Dim SegArray() As ISegment
            Dim i As Integer
            pPolygon = New Polygon
            pSC = pPolygon
            With CType(pPolyline, ISegmentCollection)
                ReDim SegArray(.SegmentCount - 1)
                ' QuerySegments fills the array starting at the element passed by reference, which
                ' is why SegArray(0) is passed rather than the array itself.
                .QuerySegments(0, .SegmentCount, SegArray(0))
            End With
            ' Segments are copied whenever the array holds at least one, so a single-segment
            ' polyline is converted as well.
            If UBound(SegArray) >= 0 Then
                pSC.AddSegments(UBound(SegArray) + 1, SegArray(0))
            End If
            ' SimplifyPreserveFromTo makes the new polygon topologically valid while keeping the
            ' from and to points of its segments.
            pPolygon.SimplifyPreserveFromTo()

            Return pPolygon
        Catch ex As Exception

            LogError(ex.ToString)
            Return Nothing



        End Try
    End Function

#End Region
End Module
