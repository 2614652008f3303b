Option Compare Text

Imports System.Windows.Forms
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem


''' <summary>
''' Keeps sector lines in step with an edited perimeter polygon: a pure move shifts them, any other
''' edit reshapes them along the new outline.
''' </summary>
Friend Class clsSectorSync

    Private mApp As IMxApplication

    ''' <summary>
    ''' Must run while the perimeter edit is pending, because the old shape comes from
    ''' IFeatureChanges.OriginalShape.
    ''' </summary>
    Friend Sub UpdatePerimSectors(ByRef MXApp As IMxApplication, ByRef PerimFeat As ESRI.ArcGIS.Geodatabase.IFeature)
        Try
            Dim DX As Double
            Dim DY As Double

            mApp = MXApp

            Dim FeatCur As IFeatureCursor = Nothing
            Using rel As New ESRI.ArcGIS.ADF.ComReleaser
                FeatCur = GetAffectedSectors(MXApp, PerimFeat)
                rel.ManageLifetime(FeatCur)
                ' Exit Sub still leaves the Using block, so the releaser disposes here too.
                If FeatCur Is Nothing Then Exit Sub

                ' DX and DY are only filled when PerimHasMoved returns True.
                If PerimHasMoved(PerimFeat, DX, DY) Then
                    OffsetLineFeatures(FeatCur, DX, DY)
                Else
                    ReshapeLineFeatures(PerimFeat, FeatCur)
                End If
            End Using
        Catch ex As Exception
            ' Errors are logged and swallowed, and sectors stored before the failure keep their
            ' new shapes.
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Shifts every sector in the cursor by the same offset. No capture date or time is written on
    ''' this path.
    ''' </summary>
    Private Sub OffsetLineFeatures(ByRef pFeatureCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor, ByRef DeltaX As Double, ByRef DeltaY As Double)
        Try
            Dim pFeature As ESRI.ArcGIS.Geodatabase.IFeature
            Dim pGeom As ESRI.ArcGIS.Geometry.IGeometry
            Dim pTransform As ESRI.ArcGIS.Geometry.ITransform2D

            pFeature = pFeatureCursor.NextFeature

            Do While Not pFeature Is Nothing
                ' Works on a copy, so the feature's shape only changes when the moved geometry is
                ' assigned back.
                pGeom = pFeature.ShapeCopy
                pTransform = pGeom
                pTransform.Move(DeltaX, DeltaY)
                pFeature.Shape = pGeom
                pFeature.Store()
                pFeature = pFeatureCursor.NextFeature
            Loop
            pFeature = Nothing
            pGeom = Nothing
            pTransform = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Moves each sector's end points from the old changed part of the boundary to the new one,
    ''' then rebuilds the sector along the new ring.
    ''' </summary>
    Private Sub ReshapeLineFeatures(ByRef PerimFeat As ESRI.ArcGIS.Geodatabase.IFeature, ByRef FeatCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor)
        Try

            Dim OldPerimBoundary As IPolyline
            Dim NewPerimBoundary As IPolyline
            Dim ChangedOldPerim As IPolyline
            Dim ChangedNewPerim As IPolyline

            Dim pPolyline As IPolyline
            Dim pPT1 As IPoint
            Dim tPoly As IPolyline
            Dim pFeat As IFeature
            Dim pGeom As IGeometry
            Dim NewSectorLine As IPolyline
            Dim NewSectorPt As IPoint
            Dim OldSectorPt As IPoint
            Dim PT2 As IPoint
            Dim tLine As IPolyline
            Dim NewFeat As IPolyline

            Dim pPerimPoly As IGeometry = GetPerimPoly(PerimFeat, False)
            NewPerimBoundary = GetPerimeterBoundary(PerimFeat, True)
            OldPerimBoundary = GetPerimeterBoundary(PerimFeat, False)

            ChangedOldPerim = CType(GetChangedPart(NewPerimBoundary, OldPerimBoundary, True), ESRI.ArcGIS.Geometry.IPolyline)
            ChangedNewPerim = CType(GetChangedPart(NewPerimBoundary, OldPerimBoundary, False), ESRI.ArcGIS.Geometry.IPolyline)
            ' The new changed part must run in the same direction as the old one. Otherwise a
            ' fraction along the old part maps to the wrong end of the new part.
            Call OrientNewBoundary(ChangedNewPerim, ChangedOldPerim)

            'Loop through the affected perimeter sectors
            pFeat = FeatCur.NextFeature
            While Not pFeat Is Nothing

                pPolyline = pFeat.ShapeCopy
                ' Only sectors that are not wholly on the old boundary are rebuilt.
                If Not SectorIsCoincident(pPolyline, OldPerimBoundary) Then
                    'Get the new end points by moving them onto the changed part of the perimeter
                    pPT1 = pPolyline.FromPoint
                    NewSectorPt = MovePointToNewBoundary(pPT1, NewPerimBoundary, OldPerimBoundary, ChangedOldPerim, ChangedNewPerim)
                    OldSectorPt = pPolyline.ToPoint
                    PT2 = MovePointToNewBoundary(OldSectorPt, NewPerimBoundary, OldPerimBoundary, ChangedOldPerim, ChangedNewPerim)

                    'Get the ring of the perimeter that the sector lies on
                    tLine = GetRingAsLine(pPerimPoly, NewSectorPt)

                    'If the sector is an 'O' sector, none of it is connected to the original perimeter
                    'All of it has to be changed to the new perimeter
                    If PointsAreSame(NewSectorPt, PT2) Then
                        'This is an 'O' sector and all of it has to be changed
                        tPoly = tLine
                    Else
                        Dim PT1ZC As Double = Me.GetPercentAlong(NewSectorPt, tLine)
                        Dim PT2ZC As Double = Me.GetPercentAlong(PT2, tLine)
                        ' When the start lies further round the ring than the end, the sector
                        ' crosses the ring's start vertex. It is then built in two pieces, e.g.
                        ' 0.8 to 1 and 0 to 0.2.
                        If PT1ZC > PT2ZC Then
                            tPoly = MakeSpanningLine(NewSectorPt, PT2, tLine)
                        Else
                            tPoly = MakeNewLine(NewSectorPt, PT2, tLine)
                        End If
                    End If

                    'Inject the sector shape into the sector feature
                    pFeat.Shape = tPoly
                    ' The date and time are set before Store so they are saved together with the
                    ' new shape.
                    UpdateDateTime(pFeat)
                    pFeat.Store()

                End If
                pFeat = FeatCur.NextFeature

            End While

            NewPerimBoundary = Nothing
            OldPerimBoundary = Nothing
            ChangedOldPerim = Nothing
            ChangedNewPerim = Nothing
            pFeat = Nothing
            pGeom = Nothing
            pPolyline = Nothing
            pPT1 = Nothing
            OldSectorPt = Nothing
            NewSectorPt = Nothing
            PT2 = Nothing
            tPoly = Nothing
            NewSectorLine = Nothing
            NewFeat = Nothing
            tLine = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

    Private Function GetPerimPoly(ByRef PerimFeat As ESRI.ArcGIS.Geodatabase.IFeature, ByRef GetOldVersion As Boolean) As IGeometry
        'This function returns the old or the current shape of the perimeter feature
        Try
            Dim PerimPoly As IGeometry
            If GetOldVersion Then
                'Return the old shape of the perimeter feature
                Dim FeatChanges As IFeatureChanges
                FeatChanges = PerimFeat
                ' OriginalShape is only read when the shape changed; otherwise the current shape
                ' serves as the old one.
                If FeatChanges.ShapeChanged Then
                    PerimPoly = FeatChanges.OriginalShape
                Else
                    PerimPoly = PerimFeat.ShapeCopy
                End If
            Else
                'Return the current shape of the perimeter feature
                PerimPoly = PerimFeat.ShapeCopy
            End If
            Return PerimPoly
        Catch ex As Exception
            LogError(ex.ToString)
            GetPerimPoly = Nothing
        End Try
    End Function

    Private Function GetPerimeterBoundary(ByRef PerimFeat As ESRI.ArcGIS.Geodatabase.IFeature, ByRef GetOldVersion As Boolean) As IPolyline
        'This function returns the boundary of the old or the current shape of the perimeter feature
        Try
            Dim PerimBoundary As IGeometry
            Dim FeatChanges As IFeatureChanges
            Dim pPerimPoly As IGeometry
            If GetOldVersion Then
                FeatChanges = PerimFeat
                If FeatChanges.ShapeChanged Then
                    pPerimPoly = FeatChanges.OriginalShape
                Else
                    pPerimPoly = PerimFeat.ShapeCopy
                End If
            Else
                pPerimPoly = PerimFeat.ShapeCopy
            End If
            Dim pTopo As ESRI.ArcGIS.Geometry.ITopologicalOperator
            pTopo = pPerimPoly
            ' The boundary of a polygon is a polyline made of all its rings.
            PerimBoundary = pTopo.Boundary
            PerimBoundary.SpatialReference = PerimBoundary.SpatialReference
            GetPerimeterBoundary = PerimBoundary
            FeatChanges = Nothing
            pTopo = Nothing
            pPerimPoly = Nothing
            PerimBoundary = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
            GetPerimeterBoundary = Nothing
        End Try
    End Function

    Private Function GetChangedPart(ByRef OldBoundary As IGeometry, ByRef NewBoundary As IGeometry, ByRef GetOldPart As Boolean) As IGeometry
        Try
            Dim Diff As ITopologicalOperator = CType(OldBoundary, ITopologicalOperator)
            ' The difference operations below need simple geometries. Simplify changes the passed
            ' geometries themselves.
            Diff.Simplify()
            Diff = CType(NewBoundary, ITopologicalOperator)
            Diff.Simplify()
            Dim ChangedPart As IGeometry
            If GetOldPart Then
                Diff = OldBoundary
                ' Difference keeps the part of one boundary that is not shared with the other.
                ChangedPart = Diff.Difference(NewBoundary)
            Else
                Diff = NewBoundary
                ChangedPart = Diff.Difference(OldBoundary)
            End If
            ChangedPart.SpatialReference = OldBoundary.SpatialReference
            GetChangedPart = ChangedPart
            Diff = Nothing
            ChangedPart = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
            GetChangedPart = Nothing
        End Try
    End Function

    Private Function MakeNewLine(ByRef FromPt As IPoint, ByRef ToPt As IPoint, ByRef Boundary As ESRI.ArcGIS.Geometry.IGeometry) As ESRI.ArcGIS.Geometry.IPolyline
        'Given pt1 and pt2, construct a line feature along the Boundary feature, whether it resides inside or outside of the input boundary
        Try
            Dim ResultLine As IPolyline = Nothing
            Dim CL As ICurve
            Dim ZFM As Double = GetPercentAlong(FromPt, Boundary)
            Dim ZTM As Double = GetPercentAlong(ToPt, Boundary)
            ' On a closed ring, fraction 1.0 is the same spot as 0.0. A start at the end becomes 0
            ' and an end at the start becomes 1, so a start at 1.0 and an end at 0.4 give 0.0 to
            ' 0.4.
            If ZFM = 1.0 Then
                ZFM = 0.0
            End If
            If ZTM = 0.0 Then
                ZTM = 1.0
            End If
            ' Equal fractions, or the full 0 to 1 range, mean the whole ring.
            If ZFM = ZTM Or (ZFM = 0 And ZTM = 1) Then
                ResultLine = GetRingAsLine(Boundary, FromPt)
            Else
                CL = Boundary
                ' asRatio True makes the subcurve arguments fractions from 0 to 1, not distances.
                CL.GetSubcurve(ZFM, ZTM, True, ResultLine)
            End If

            ResultLine.SpatialReference = Boundary.SpatialReference
            MakeNewLine = ResultLine
            CL = Nothing
            ResultLine = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
            MakeNewLine = Nothing
        End Try


    End Function

    Private Function MovePointToNewBoundary(ByRef PT As IPoint, ByRef OldBdy As IGeometry, ByRef NewBdy As IGeometry, ByRef OldPart As IGeometry, ByRef NewPart As IGeometry) As IPoint
        Try
            Dim ResultPoint As IPoint
            Dim Z As Double
            Dim CL As ICurve
            'If the point is on the new perimeter line, return the point
            If PointOnBoundary(PT, NewBdy) Then
                ' A point already on the new boundary is returned unchanged.
                MovePointToNewBoundary = PT
            Else
                'Return a ZAlong pt from the corresponding line in the new section
                ResultPoint = New PointClass
                ResultPoint.SetEmpty()
                CL = NewPart
                ' Keeps the point's relative position. A point 0.25 along the old changed part
                ' lands 0.25 along the new changed part.
                Z = GetPercentAlong(PT, OldPart)
                ResultPoint.SpatialReference = OldBdy.SpatialReference
                ' esriNoExtension keeps the result on the curve.
                CL.QueryPoint(esriSegmentExtension.esriNoExtension, Z, True, ResultPoint)
                MovePointToNewBoundary = ResultPoint
            End If
            CL = Nothing
            ResultPoint = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
            MovePointToNewBoundary = Nothing
        End Try

    End Function

    Private Function PointOnBoundary(ByRef PT As IPoint, ByRef Boundary As IGeometry) As Boolean
        Try
            Dim A As IRelationalOperator = Boundary
            ' A point at a polyline end is not contained by the line but touches it, so both tests
            ' are needed.
            PointOnBoundary = A.Contains(PT) Or A.Touches(PT)
            A = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
            PointOnBoundary = False
        End Try
    End Function

    Private Function GetPercentAlong(ByRef PT As IPoint, ByRef Line As IGeometry) As Double
        'given a pt on a line, return the percent along the line the point is
        Try
            Dim ResultPoint As IPoint = Nothing
            Dim CL As ICurve = Line
            Dim bRight As Boolean
            Dim d As Double
            Dim ZAlong As Double
            ' With asRatio True, ZAlong is a fraction from 0 to 1. Points beyond either end snap
            ' to that end.
            CL.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, PT, True, ResultPoint, ZAlong, d, bRight)
            GetPercentAlong = ZAlong
            CL = Nothing
            ResultPoint = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
            ' On error the result is 0.0, which callers read as the start of the line.
            GetPercentAlong = 0.0
        End Try
    End Function

    Private Sub OrientNewBoundary(ByRef NewBoundary As IGeometry, ByRef OldBoundary As IGeometry)
        'Make sure the NewBoundary has the same orientation as the OldBoundary
        Try
            'Get the first point in the changed Part of the NewBoundary that corresponds to the first point in the changed part of the OldBoundary
            Dim OldCurve As ICurve
            OldCurve = OldBoundary
            Dim NewCurve As ICurve
            NewCurve = NewBoundary
            Dim OldRelOP As IRelationalOperator
            OldRelOP = NewCurve.FromPoint
            ' The new part is reversed only when it is open and does not start where the old part
            ' starts. Closed parts are left as they are.
            If Not OldRelOP.Equals(NewCurve.ToPoint) AndAlso Not OldRelOP.Equals(OldCurve.FromPoint) Then
                NewCurve.ReverseOrientation()
            End If

            OldRelOP = Nothing
            OldCurve = Nothing
            NewCurve = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Function MakeSpanningLine(ByRef FromPoint As IPoint, ByRef ToPoint As IPoint, ByRef NewBoundary As IGeometry) As IPolyline
        'This function returns a polyline that connects two points, where the line is created
        'by going from a point to the end of the NewBoundary (tFL1) and then from the beginning of
        ' the NewBoundary (tFL2) to the ToPoint
        Try
            Dim tFL1 As IPolyline = Nothing
            Dim tFL2 As IPolyline = Nothing
            'Get the z-value of the points
            Dim FZ As Double = GetPercentAlong(FromPoint, NewBoundary)
            Dim TZ As Double = GetPercentAlong(ToPoint, NewBoundary)
            ' After the swap FZ holds the larger fraction, so the line runs from FZ to 1 and then
            ' from 0 to TZ.
            If FZ < TZ Then
                Dim Z As Double = FZ
                FZ = TZ
                TZ = Z
            End If

            Dim tLine As IPolyline
            Dim OL12 As ICurve
            Dim tTop As ITopologicalOperator
            If FZ = TZ Then
                'the To and From points are the same (i.e. an 'O' sector)
                tLine = GetRingAsLine(NewBoundary, FromPoint)
            Else
                'Join the parts of the New Boundary that run from the first point to the end and from the start to the second point
                OL12 = NewBoundary
                OL12.GetSubcurve(FZ, 1, True, tFL1)
                OL12.GetSubcurve(0, TZ, True, tFL2)
                tTop = tFL2
                tTop.Simplify()
                tTop = tFL1
                tTop.Simplify()
                ' The two pieces meet at the ring's start/end vertex, and the union joins them
                ' into one line.
                tLine = tTop.Union(tFL2)
            End If
            MakeSpanningLine = tLine
            tFL1 = Nothing
            tFL2 = Nothing
            tLine = Nothing
            tTop = Nothing
            OL12 = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
            MakeSpanningLine = Nothing
        End Try


    End Function

    Private Function PerimHasMoved(ByRef pFeature As ESRI.ArcGIS.Geodatabase.IFeature, ByRef DeltaX As Double, ByRef DeltaY As Double) As Boolean
        Try
            Dim bMoved As Boolean = False
            Dim pFeatureChanges As ESRI.ArcGIS.Geodatabase.IFeatureChanges = pFeature
            Dim pOldGeometry As ESRI.ArcGIS.Geometry.IGeometry = pFeatureChanges.OriginalShape
            Dim pNewGeometry As ESRI.ArcGIS.Geometry.IGeometry = pFeature.ShapeCopy
            Dim pOldCurve As ESRI.ArcGIS.Geometry.ICurve = pOldGeometry
            Dim pNewCurve As ESRI.ArcGIS.Geometry.ICurve = pNewGeometry
            Dim pOldArea As ESRI.ArcGIS.Geometry.IArea = pOldGeometry
            Dim pNewArea As ESRI.ArcGIS.Geometry.IArea = pNewGeometry
            ' A move is first suspected when length and area agree after truncating to five decimals. For
            ' example, lengths 1234.567891 and 1234.567894 both become 123456789.
            bMoved = ((Int(pOldCurve.Length * 100000)) = (Int(pNewCurve.Length * 100000))) And ((Int(pOldArea.Area * 100000)) = (Int(pNewArea.Area * 100000)))
            If bMoved Then
                ' The offset comes from the first vertex. An old FromPoint of (100,200) and a new
                ' one of (103,198) give DX=3 and DY=-2.
                Dim ShiftX As Double = pNewCurve.FromPoint.X - pOldCurve.FromPoint.X
                Dim ShiftY As Double = pNewCurve.FromPoint.Y - pOldCurve.FromPoint.Y
                ' It is a move only if the old shape shifted by that offset matches the new shape.
                Dim pShifted As ESRI.ArcGIS.Geometry.IGeometry = CType(pOldGeometry, IClone).Clone
                CType(pShifted, ESRI.ArcGIS.Geometry.ITransform2D).Move(ShiftX, ShiftY)
                bMoved = CType(pShifted, ESRI.ArcGIS.Geometry.IRelationalOperator).Equals(pNewGeometry)
                If bMoved Then
                    DeltaX = ShiftX
                    DeltaY = ShiftY
                End If
            End If
            PerimHasMoved = bMoved
            pFeatureChanges = Nothing
            pOldGeometry = Nothing
            pNewGeometry = Nothing
            pOldCurve = Nothing
            pNewCurve = Nothing
            pOldArea = Nothing
            pNewArea = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
            PerimHasMoved = False
        End Try

    End Function

    Friend Sub DeleteSectors(ByRef MXApp As ESRI.ArcGIS.ArcMapUI.IMxApplication, ByRef PerimFeat As ESRI.ArcGIS.Geodatabase.IFeature)
        Try
            'This routine deletes any sectors connected to the updated perimeter

            Dim pSectorClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing
            Dim pSectorTable As ESRI.ArcGIS.Geodatabase.ITable = Nothing
            Dim qf1 As ESRI.ArcGIS.Geodatabase.IQueryFilter
            Dim fc1 As ESRI.ArcGIS.Geodatabase.IFeatureCursor = Nothing
            Dim f1 As ESRI.ArcGIS.Geodatabase.IFeature
            pSectorClass = GetSectorClass(MXApp)
            Using rel As New ESRI.ArcGIS.ADF.ComReleaser
                If Not pSectorClass Is Nothing Then
                    pSectorTable = pSectorClass
                    qf1 = New ESRI.ArcGIS.Geodatabase.QueryFilterClass
                    ' OID is an integer, so the clause needs no quoting.
                    qf1.WhereClause = "PerimeterID = " & PerimFeat.OID
                    ' Skips opening a cursor when no sector matches.
                    If pSectorTable.RowCount(qf1) > 0 Then
                        ' Recycling False gives a separate feature object per row for Delete.
                        fc1 = pSectorClass.Search(qf1, False)
                        rel.ManageLifetime(fc1)
                        f1 = fc1.NextFeature
                        Do While Not f1 Is Nothing
                            f1.Delete()
                            f1 = fc1.NextFeature
                        Loop
                    End If
                End If
            End Using
            pSectorClass = Nothing
            qf1 = Nothing
            pSectorTable = Nothing
            f1 = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Function GetRingAsLine(ByRef pPolygon As IGeometry, ByRef PT As IPoint) As ESRI.ArcGIS.Geometry.IPolyline
        'Returns the outer or inner ring as a polyline when passed either the outer or inner boundary of the polygon. 
        Try
            Dim pPolyline As IPolyline = Nothing
            Dim mindist As Double = 387420489
            Dim geomcoll As IGeometryCollection
            geomcoll = pPolygon
            Dim pProx As IProximityOperator
            pProx = PT
            'Now get all the rings and find the one the point lies on
            Dim MinRing As Integer = 0
            Dim pRing As IRing
            Dim i As Integer
            ' The first ring the point lies on is used, in the polygon's ring order.
            For i = 0 To geomcoll.GeometryCount - 1
                'Get the next ring
                pRing = geomcoll.Geometry(i)
                Dim pPointColl2 As IPointCollection = CType(pRing, IPointCollection)
                pPolyline = New PolylineClass
                pPolyline.SetEmpty()
                pPolyline.SpatialReference = pPolygon.SpatialReference
                Dim pPointColl As IPointCollection
                'Put the ring into a polyline
                pPointColl = pPolyline
                pPointColl.AddPointCollection(pPointColl2)
                If PointOnBoundary(PT, CType(pPointColl, ESRI.ArcGIS.Geometry.IGeometry)) Then
                    MinRing = i
                    Exit For
                End If
            Next

            'The rings segments should all be in the same orientation, so find out if this one is an exterior ring
            Dim pRing2 As IRing = geomcoll.Geometry(i)
            ' Interior rings are reversed so they run in the same direction as exterior rings.
            ' This keeps fractions comparable between rings.
            If Not pRing2.IsExterior Then
                pPolyline.ReverseOrientation()
            End If
            Return pPolyline
        Catch ex As Exception
            LogError(ex.ToString)
            GetRingAsLine = Nothing
        End Try


    End Function

    Private Function SectorIsCoincident(ByRef SectorLine As IGeometry, ByRef BoundaryLine As IGeometry) As Boolean
        'Returns 'true' if the sector lies on top of a part of the perimeter.
        Try
            Dim RO As IRelationalOperator
            RO = SectorLine
            ' True only when the whole sector lies on the boundary line.
            Return RO.Within(BoundaryLine)
        Catch ex As Exception
            LogError(ex.ToString)
            SectorIsCoincident = False
        End Try
    End Function

    Private Function PointsAreSame(ByRef Point1 As IPoint, ByRef point2 As IPoint) As Boolean
        'Determine if two points are equal
        Try
            Dim PR As IRelationalOperator
            PR = Point1
            ' Spatial equality, decided within the spatial reference tolerance.
            Return PR.Equals(point2)
        Catch ex As Exception
            LogError(ex.ToString)
            PointsAreSame = False
        End Try


    End Function

    Private Sub UpdateDateTime(ByRef pFeat As ESRI.ArcGIS.Geodatabase.IFeature)
        Try
            'Update the capture date and time 
            Dim fl As ESRI.ArcGIS.Geodatabase.IFields
            Dim pField As ESRI.ArcGIS.Geodatabase.IField
            Dim fld As Integer
            fl = pFeat.Fields
            For fld = 0 To fl.FieldCount - 1
                pField = fl.Field(fld)
                ' Option Compare Text makes the name and alias matches case-insensitive.
                If pField.Name = "CaptureDate" Or pField.AliasName = "CaptureDate" Then
                    pFeat.Value(fld) = Today
                End If
                If pField.Name = "CaptureTime" Or pField.AliasName = "CaptureTime" Then
                    ' The time is stored as four-digit 24-hour text, so 14:05 becomes "1405".
                    pFeat.Value(fld) = Now.ToString("HHmm")
                End If
            Next
        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub



End Class
