Option Compare Text
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Editor

''' <summary>
''' Keeps breakpoint features in step with perimeter features. Each breakpoint records the level,
''' label angle, copied metadata and capture time where sector lines meet.
''' </summary>
Friend Class clsBreakPointSync

#Region "Enums"
    ''' <summary>
    ''' Values are stored in the BreakType field. Lower numbers are higher levels, and -1 means no
    ''' level differs or an error occurred.
    ''' </summary>
    Private Enum FIMTBreakType
        BTUnknown = -1
        BTZone = 0
        BTBranch = 1
        BTDivision = 2
        BTSector = 3
    End Enum

#End Region

#Region "Internal (Friend) methods"
    Friend Sub DeleteBreakPoints(ByRef MXApp As IMxApplication, ByRef PerimFeat As IFeature)
        ' Used to delete Breakpoint features associated with a given perimeter feature 
        '
        ' Entry:    MXApp - pointer to Mainframe
        '           pPerimFeat - perimeter feature which Breakpoints are to be updated
        '
        ' Exit: none
        '

        Try

            Dim pBreakptFC As IFeatureClass
            Dim pCursor As IFeatureCursor = Nothing
            Dim pFeat As IFeature
            Dim pQFilter As IQueryFilter
            Dim pBreakptTable As ITable = Nothing

            pBreakptFC = GetBreakptClass(MXApp)
            If pBreakptFC Is Nothing Then
                GoTo ExitProc
            Else
                pBreakptTable = pBreakptFC
            End If

            'build query
            pQFilter = New QueryFilter

            ' Breakpoints are linked to their perimeter only through PerimeterID, which holds the
            ' perimeter's object ID.
            pQFilter.WhereClause = "PerimeterID = " & PerimFeat.OID()

            ' Counting first avoids opening a cursor when the perimeter has no breakpoints.
            If pBreakptTable.RowCount(pQFilter) > 0 Then
                Using pComReleaser As New ComReleaser
                    ' The cursor is non-recycling (False), so each row is a separate object that
                    ' can be deleted and then released by the ComReleaser.
                    pCursor = pBreakptFC.Search(pQFilter, False)
                    pComReleaser.ManageLifetime(pCursor)
                    pFeat = pCursor.NextFeature
                    While Not pFeat Is Nothing
                        pFeat.Delete()
                        pComReleaser.ManageLifetime(pFeat)
                        pFeat = pCursor.NextFeature
                    End While
                End Using
            End If
            'flushing the recycling bin!
ExitProc:
            pBreakptFC = Nothing
            pQFilter = Nothing
            pBreakptTable = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' For each affected sector, checks both ends and adds a breakpoint where another line meets
    ''' that end and none exists yet.
    ''' </summary>
    Friend Sub UpdatePerimPoints(ByRef MXApp As IMxApplication, ByRef PerimFeat As IFeature)
        ' Updating the breakpoint features associated with the specified perimeter feature
        '
        ' Entry:    MXApp - pointer to Mainframe
        '           pPerimFeat - perimeter feature which Breakpoints are to be updated
        '
        ' Exit: none
        '
        Try

            Dim pBPFC As IFeatureClass      'breakpoint featureclass
            Dim FTBreakType As FIMTBreakType
            Dim pEditor As IEditor
            Dim NextFeat As IFeature
            Dim pCursor As IFeatureCursor = Nothing
            Dim SectFeat As IFeature = Nothing
            Dim CheckRotationAngle As Short

            NextFeat = Nothing
            pEditor = GetEditor()
            pBPFC = GetBreakptClass(MXApp)
            If pBPFC Is Nothing Then
                GoTo ExitProc
            End If

            Using pComReleaser As New ComReleaser
                'get collection of affected Sectors
                pCursor = GetAffectedSectors(MXApp, PerimFeat)
                pComReleaser.ManageLifetime(pCursor)

                If Not pCursor Is Nothing Then
                    SectFeat = pCursor.NextFeature
                    'update Sector points according to end points where they exist
                    While Not SectFeat Is Nothing
                        ' Only ends without an existing breakpoint for this perimeter get a new
                        ' one, so repeated calls do not create duplicates at the same end.
                        If Not BreakpointAtEnd(pBPFC, SectFeat, PerimFeat, FIMTLineEnd.LEFrom) Then
                            NextFeat = GetAdjacentFeature(SectFeat, FIMTLineEnd.LEFrom)
                            ' An end with no other line touching it gets no breakpoint.
                            If Not NextFeat Is Nothing Then
                                FTBreakType = BreakType(SectFeat, NextFeat)
                                CheckRotationAngle = GetRotationAngle(SectFeat, NextFeat, FIMTLineEnd.LEFrom)
                                CreateBreakPt(pBPFC, SectFeat, PerimFeat, FIMTLineEnd.LEFrom, FTBreakType, CheckRotationAngle, pEditor)
                            End If
                        End If
                        If Not BreakpointAtEnd(pBPFC, SectFeat, PerimFeat, FIMTLineEnd.LETo) Then
                            NextFeat = GetAdjacentFeature(SectFeat, FIMTLineEnd.LETo)
                            If Not NextFeat Is Nothing Then
                                FTBreakType = BreakType(SectFeat, NextFeat)
                                CheckRotationAngle = GetRotationAngle(SectFeat, NextFeat, FIMTLineEnd.LETo)
                                CreateBreakPt(pBPFC, SectFeat, PerimFeat, FIMTLineEnd.LETo, FTBreakType, CheckRotationAngle, pEditor)
                            End If
                        End If
                        SectFeat = pCursor.NextFeature
                    End While
                End If
            End Using 'ENDS USING COMRELEASER


ExitProc:
            'set objects to nothing not neccessary as they automatically clean up between procedures
            pBPFC = Nothing
            SectFeat = Nothing
            NextFeat = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the breakpoints of every perimeter from scratch.
    ''' </summary>
    Friend Sub UpdateAllBreakpoints(ByRef MXApp As IMxApplication)
        '   This sub called by FIMTAutoUpdate Sub
        '   and from menuItemPerimSwitchToggle event handler
        '
        '   Entry:
        '       MXApp - pointer to Mainframe object
        '   Exit:
        '       none
        '   Dependents:
        '       GetAffectedSectors function
        Try

            Dim pCursor As IFeatureCursor = Nothing
            Dim pPerimFC As IFeatureClass
            Dim pPerimFeat As IFeature = Nothing

            pPerimFC = GetPerimeterClass(MXApp)
            If pPerimFC Is Nothing Then
                GoTo ExitProc
            End If
            ' An empty perimeter class leaves existing breakpoints untouched.
            If pPerimFC.FeatureCount(Nothing) <= 0 Then GoTo ExitProc
            Using pComReleaser As New ComReleaser
                pCursor = pPerimFC.Search(Nothing, False)
                pComReleaser.ManageLifetime(pCursor)
                pPerimFeat = pCursor.NextFeature
                While Not pPerimFeat Is Nothing
                    ' Deleting first is what makes this a full rebuild: UpdatePerimPoints skips
                    ' any line end that already holds a breakpoint for this perimeter, so without
                    ' the delete, old break types, angles, metadata and capture dates would stay
                    ' unchanged.
                    Call DeleteBreakPoints(MXApp, pPerimFeat)
                    Call UpdatePerimPoints(MXApp, pPerimFeat)
                    pPerimFeat = pCursor.NextFeature
                End While
            End Using 'ENDS USING COMRELEASER

ExitProc:
            pPerimFC = Nothing
            pPerimFeat = Nothing
            pCursor = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub
#End Region

#Region "Private methods"
    Private Function BreakpointAtEnd(ByRef BreakPointFC As IFeatureClass, ByRef LineFeat As IFeature, ByRef PerimFeat As IFeature, ByRef WhichEnd As FIMTLineEnd) As Boolean
        'NOT A PUBLIC METHOD
        'This sub is called by UpdatePerimPoints sub
        '   Entry:
        '       BreakpointFC is feature class object for breakpoints
        '       LineFeature is feature whose end we are checking for common breakpoints
        '       PerimFeature is the perimeter feature being updated
        '       WhichEnd is enum determining which end of the feature to test
        '   Exit:
        '       Returns TRUE or FALSE as appropriate
        Try

            BreakpointAtEnd = False
            Dim BreakptPt As IPoint = Nothing
            Dim pCursor As IFeatureCursor = Nothing
            Dim pBPFeat As IFeature
            Dim pBPGeom As IPoint
            Dim pLine As IPolyline
            Dim pQFilter As IQueryFilter
            Dim pProxOper As IRelationalOperator
            Dim pTable As ITable = Nothing

            'get end point of line feature
            pLine = LineFeat.ShapeCopy
            Select Case WhichEnd
                Case FIMTLineEnd.LEFrom
                    BreakptPt = pLine.FromPoint
                Case FIMTLineEnd.LETo
                    BreakptPt = pLine.ToPoint
            End Select
            pProxOper = BreakptPt
            'build query to find if any breakpoint features 
            'from this perimeter already exist at this line end.

            pQFilter = New QueryFilter
            pQFilter.WhereClause = "PerimeterID = " & PerimFeat.OID()

            pTable = BreakPointFC
            BreakpointAtEnd = False
            If pTable.RowCount(pQFilter) > 0 Then
                Using pComReleaser As New ComReleaser
                    pCursor = BreakPointFC.Search(pQFilter, False)
                    pComReleaser.ManageLifetime(pCursor)
                    pBPFeat = pCursor.NextFeature
                    While Not pBPFeat Is Nothing
                        pBPGeom = pBPFeat.ShapeCopy
                        ' IRelationalOperator.Equals tests spatial equality, not object identity.
                        ' A match is expected because CreateBreakPt builds each point from the
                        ' same line end coordinates that are read here.
                        If pProxOper.Equals(pBPGeom) Then
                            BreakpointAtEnd = True
                            Exit While
                        End If
                        pBPFeat = pCursor.NextFeature()
                    End While
                End Using
            End If

ExitProc:
            pLine = Nothing
            BreakptPt = Nothing
            pTable = Nothing
            pQFilter = Nothing
            pBPFeat = Nothing
            pBPGeom = Nothing
            pProxOper = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
            ' On error the end is reported as free, so a breakpoint may then be created there.
            BreakpointAtEnd = False
        End Try

    End Function

    Private Sub CreateBreakPt(ByRef BreakptFC As IFeatureClass, ByRef SectorFeat As IFeature, ByRef PerimFeat As IFeature, ByRef WhichEnd As FIMTLineEnd, ByRef BreakType As FIMTBreakType, ByRef RotationAngle As Short, ByRef pEditor As IEditor)
        '   NOT A PUBLIC FUNCTION
        '   This sub is called by UpdatePerimPoints sub
        '       Entry:
        '       BreakptFC is feature class object for breakpoints
        '       SectorFeature is feature whose end we are checking for common breakpoints
        '       PerimFeature is the perimeter feature being updated
        '       WhichEnd is enum determining which end of the feature to test
        '       Exit:
        '       None
        '

        Try
            Dim pBreakPtFeat As IFeature
            Dim pGeoDS As IGeoDataset 'FIMT breakpoint featureclass
            Dim pBreakptGeom As IPoint = Nothing
            Dim pLineGeom As IPolyline
            Dim pSpatialRef As ISpatialReference
            Dim clsMetadata As clsFIMTMetadataNET

            pGeoDS = BreakptFC.FeatureDataset
            pSpatialRef = pGeoDS.SpatialReference
            pLineGeom = SectorFeat.ShapeCopy
            Select Case WhichEnd
                Case FIMTLineEnd.LEFrom
                    pBreakptGeom = pLineGeom.FromPoint
                Case FIMTLineEnd.LETo
                    pBreakptGeom = pLineGeom.ToPoint
            End Select
            ' Assigning SpatialReference labels the point without projecting it, so sector
            ' coordinates must already be in the dataset's reference. If the breakpoint class sits
            ' outside a feature dataset, pGeoDS is Nothing and this throws; the error is logged
            ' and no feature is created.
            pBreakptGeom.SpatialReference = pSpatialRef
            pBreakPtFeat = BreakptFC.CreateFeature
            ' FindField returns -1 for a missing field, and writing to that index throws; the
            ' error is logged and Store is not reached.
            pBreakPtFeat.Value(pBreakPtFeat.Fields.FindField("PerimeterID")) = PerimFeat.OID
            pBreakPtFeat.Value(pBreakPtFeat.Fields.FindField("BreakType")) = BreakType
            pBreakPtFeat.Value(pBreakPtFeat.Fields.FindField("Angle")) = RotationAngle
            'copy PerimeterFeature attributes to the new Breakpoint
            clsMetadata = New clsFIMTMetadataNET()
            clsMetadata.GetFeatureMetaData(PerimFeat)
            clsMetadata.SaveMetadata(pBreakPtFeat)
            pBreakPtFeat.Shape = pBreakptGeom
            ' This stamp comes after the metadata copy, so the capture fields always show when
            ' this breakpoint was created, even if the copied metadata sets them.
            UpdateDateTime(pBreakPtFeat)
            pBreakPtFeat.Store()

ExitProc:
            pLineGeom = Nothing
            pBreakptGeom = Nothing
            pBreakPtFeat = Nothing
            clsMetadata = Nothing
        Catch ex As Exception
            LogError(ex.ToString)

        End Try

    End Sub

    Private Function GetAdjacentFeature(ByRef SectorFeat As IFeature, ByRef WhichEnd As FIMTLineEnd) As IFeature
        '   Gets the feature joining the end of the line feature
        '   passed to it by the calling function
        '   Entry:
        '       SectorFeature is line feature ,
        '       WhichEnd is enum identifying the end to test

        Try
            Dim NewFeat As IFeature
            Dim breakpt As IPoint = Nothing
            Dim pLine As IPolyline
            Dim pFeatCursor As IFeatureCursor = Nothing
            Dim pFeatCLass As IFeatureClass
            Dim pSpatialFilter As ISpatialFilter
            Dim pTable As ITable = Nothing

            'find the adjacent line feature
            pFeatCLass = SectorFeat.Class
            pLine = SectorFeat.ShapeCopy
            Select Case WhichEnd
                Case FIMTLineEnd.LEFrom
                    breakpt = pLine.FromPoint
                Case FIMTLineEnd.LETo
                    breakpt = pLine.ToPoint
            End Select

            'create new spatial filter
            pSpatialFilter = New SpatialFilter
            ' A point touches a line only at the line's end points, so this finds lines that start
            ' or end here and not lines that merely pass through the point.
            pSpatialFilter.Geometry = breakpt
            pSpatialFilter.GeometryField = pFeatCLass.ShapeFieldName

            pSpatialFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelTouches
            ' The sector touches its own end point too, so it is excluded by object ID; otherwise
            ' it could be returned as its own neighbour.
            pSpatialFilter.WhereClause = SectorFeat.Class.OIDFieldName & " <> " & SectorFeat.OID
            pSpatialFilter.SearchOrder = esriSearchOrder.esriSearchOrderSpatial
            NewFeat = Nothing

            pTable = pFeatCLass
            ' If several lines meet at the point, only the first row from the cursor is used, and
            ' this filter does not fix which one that is.
            If pTable.RowCount(pSpatialFilter) > 0 Then
                Using pComReleaser As New ComReleaser
                    'apply spatial filter
                    pFeatCursor = pFeatCLass.Search(pSpatialFilter, False)
                    pComReleaser.ManageLifetime(pFeatCursor)

                    'load collection of line features touching the perimeter polygon feature
                    NewFeat = pFeatCursor.NextFeature
                End Using
            End If

ExitProc:
            ' The returned feature outlives the cursor, which was released when the Using block
            ' ended.
            GetAdjacentFeature = NewFeat
            pFeatCLass = Nothing
            pLine = Nothing
            breakpt = Nothing
            pSpatialFilter = Nothing
            pTable = Nothing

            'Although theses are out of scope and therefore automatically set to nothing, it is considered good practice to do 
            'explicitly nevertheless
            NewFeat = Nothing

            Exit Function
        Catch ex As Exception
            LogError(ex.ToString)
            GetAdjacentFeature = Nothing

        End Try
    End Function

    Private Function BreakType(ByRef SectorFeat1 As IFeature, ByRef SectorFeat2 As IFeature) As FIMTBreakType
        '   This function compares the fields of the specified pair of sectors
        '   starting at the highest level. The first field that does not have the same value is identified as the level at which the break occurs.
        '   Entries:
        '       SectorFeature1 is first of pair of sectors which are tested
        '       SectorFeature2 is second of pair of sectors which are tested
        '   Exit:
        '       returns integer indicating position of used in breakpoint setup
        '      

        Try

            Dim ZoneField As Integer, BranchField As Integer
            Dim DivisionField As Integer, SectorField As Integer
            Dim pFields As IFields

            ' A missing neighbour is treated as a zone-level break.
            If SectorFeat2 Is Nothing Then
                'the adjacent line feature is null, therefore
                'breaktyoe must be Zone
                BreakType = FIMTBreakType.BTZone
            Else
                ' Field indexes are taken from the first feature and used for both. This relies on
                ' both features coming from the same class, which GetAdjacentFeature ensures by
                ' searching the sector's own class.
                pFields = SectorFeat1.Fields

                With pFields
                    ZoneField = .FindField("ZoneID")
                    BranchField = .FindField("BranchID")
                    DivisionField = .FindField("DivisionID")
                    SectorField = .FindField("SectorID")
                End With

                'find zonefield
                If SectorFeat1.Value(ZoneField) <> SectorFeat2.Value(ZoneField) Then
                    ' The highest differing level wins. For example, the same zone with a
                    ' different branch and a different division gives BTBranch.
                    BreakType = FIMTBreakType.BTZone
                ElseIf SectorFeat1.Value(BranchField) <> SectorFeat2.Value(BranchField) Then
                    BreakType = FIMTBreakType.BTBranch
                    'Then find Divisionfield
                ElseIf SectorFeat1.Value(DivisionField) <> SectorFeat2.Value(DivisionField) Then
                    BreakType = FIMTBreakType.BTDivision
                    'Finally find Sectorfield
                ElseIf SectorFeat1.Value(SectorField) <> SectorFeat2.Value(SectorField) Then
                    BreakType = FIMTBreakType.BTSector
                Else
                    'this should never happen
                    BreakType = FIMTBreakType.BTUnknown
                End If
            End If
            pFields = Nothing

ExitProc:

        Catch ex As Exception
            LogError(ex.ToString)
            BreakType = FIMTBreakType.BTUnknown

        End Try

    End Function

    Private Function GetRotationAngle(ByRef SectorFeat1 As IFeature, ByRef SectorFeat2 As IFeature, ByRef WhichEnd As FIMTLineEnd) As Short
        '   This function extracts the vertex of the sector feature to be tested
        '   and returns the rotation angle at that vertex.
        '   Entries:
        '   SectorFeat1 is sector to be tested
        '   SectorFeat2 is adjacent sector to be tested
        '   WhichEnd determines the end needing to be tested
        '   Exit:
        '   returns value responsible for setting collar angle
        '   angle between stated vertex and its adjacent vertex in first sector
        '   and angle between stated vertex and its adjacent vertex in the second sector (if exists!)      

        Try

            Dim pIntersectLine As ILine
            Dim pStartPt As IPoint
            Dim fAngleArc As Double
            Dim theitaVal As Double, fPI As Double
            Dim pSectorGeom As IPolyline
            Dim pExtendedLine As IConstructLine
            Dim pCurve As ICurve
            Dim pDefaultLine As ILine
            Dim pStartVertexPoint As IPoint
            Dim pAdjacentVertexPoint As IPoint

            'find the end vertex of this sector being split by the Perimeter
            pSectorGeom = SectorFeat1.ShapeCopy
            If WhichEnd = FIMTLineEnd.LEFrom Then
                pStartPt = pSectorGeom.FromPoint
            Else
                pStartPt = pSectorGeom.ToPoint
            End If
            If Not SectorFeat2 Is Nothing Then
                pStartVertexPoint = GetAdjacentVertex(SectorFeat1.ShapeCopy, pStartPt)
                pAdjacentVertexPoint = GetAdjacentVertex(SectorFeat2.ShapeCopy, pStartPt)

                'find angle bisector between line in start of the adjacent sector and the line in end (BreakPoint) of the starter Sector
                pExtendedLine = New Line

                ' Bisects the angle at the shared end point between the neighbouring vertex of
                ' each line. Only the bisector's direction is used later, so its 0.01 length just
                ' needs to be non-zero.
                pExtendedLine.ConstructAngleBisector(pStartVertexPoint, pStartPt, pAdjacentVertexPoint, 0.01, False)

                pIntersectLine = pExtendedLine

            Else
                'find the adjacent vertex in the end vertex of this sector
                pStartVertexPoint = GetAdjacentVertex(SectorFeat1.ShapeCopy, pStartPt)

                'since we are at the end of the perimeter, there is no adjacent sector,
                'therefore we will project a line at right angle to the line
                pDefaultLine = New Line
                pDefaultLine.SetEmpty()
                pDefaultLine.PutCoords(pStartVertexPoint, pStartPt)
                pCurve = pDefaultLine
                pIntersectLine = New Line
                pIntersectLine.SetEmpty()

                'create the new line
                pCurve.QueryNormal(esriSegmentExtension.esriNoExtension, 0.5, True, 0.01, pIntersectLine)

            End If

            'now find out at what angle this new line intersects with a straight line drawn North(true).
            theitaVal = pIntersectLine.Angle
            fPI = 4 * Math.Atan(1)
            fAngleArc = theitaVal * (180 / fPI)

            'if this line has a negative angle ie any angle more than 180 degrees - 
            'adjust it to a positive angle
            If fAngleArc < 0 Then
                ' This maps the range onto 0 to 360; for example, -pi/2 gives -90 degrees, which
                ' becomes 270.
                fAngleArc = fAngleArc + 360
            End If

            'finally convert arithmetic  angle to geographic
            fAngleArc = ConvertToGeographic(fAngleArc)

            ' Math.Round rounds halves to even, so 90.5 becomes 90. A value such as 359.6 rounds
            ' to 360, so the stored angle can range from 0 to 360.
            GetRotationAngle = CShort(Math.Round(fAngleArc))

ExitProc:
            pSectorGeom = Nothing
            pStartPt = Nothing
            pStartVertexPoint = Nothing
            pAdjacentVertexPoint = Nothing
            pDefaultLine = Nothing
            pExtendedLine = Nothing
            pCurve = Nothing
            pIntersectLine = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
            'return a rotation angle of zero
            GetRotationAngle = 0

        End Try

    End Function

    ''' <summary>
    ''' Returns the vertex next to TestPt, which must be one of the line's ends.
    ''' </summary>
    Private Function GetAdjacentVertex(ByRef Line1 As IPolyline, ByRef TestPt As IPoint) As IPoint
        '   Given a line and a vertex, this function returns the adjacent node
        '   Entries:
        '   Line1 is the parent polyline
        '   TestPt is the point to be tested for (start or end node)
        '   Exit:
        '   Returns adjacent vertex

        Try


            Dim pStartVertex As IPoint
            Dim pVertexIndex As Integer
            Dim pPointCollection As IPointCollection
            Dim pProximityOper As IProximityOperator

            pProximityOper = TestPt
            pPointCollection = Line1

            ' A distance of zero or less means the test point is the From point, so index 1 is the
            ' second vertex. Any other point is taken to be the To end, and index PointCount - 2
            ' is used; for example, with 5 points that is index 3. On a two-vertex line, both
            ' cases return the opposite end.
            If pProximityOper.ReturnDistance(Line1.FromPoint) <= 0 Then
                pVertexIndex = 1
            Else
                pVertexIndex = pPointCollection.PointCount - 2
            End If

            pStartVertex = pPointCollection.Point(pVertexIndex)

            GetAdjacentVertex = pStartVertex

ExitProc:
            'Again these variables are out of scope therefore automatically set to nothing, but setting them to nothing deliberately anyway
            pStartVertex = Nothing
            pPointCollection = Nothing
            pProximityOper = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
            GetAdjacentVertex = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Converts arithmetic degrees (counter-clockwise from east) to geographic degrees (clockwise
    ''' from north). Examples: 0 gives 90, 90 gives 0, 180 gives 270, 270 gives 180, 360 gives 90.
    ''' Input outside 0 to 360 falls through both branches and returns 0.
    ''' </summary>
    Private Function ConvertToGeographic(ByRef dblArith As Double) As Double
        'NOT AN API METHOD
        '   This sets the rotation angle in FIMT for sector labels,
        '   converting the value to a geographic angle
        '   in the case of the angle bisector 
        '   Entries:
        '       dblArith is angle to be converted in degrees
        '   Exit:
        '       returns geographic angle in degrees

        Try
            Dim geotoArith As Double

            geotoArith = 0

            'first convert back to geographic
            If dblArith >= 0 And dblArith <= 90 Then
                geotoArith = (90 - dblArith)
            ElseIf dblArith > 90 And dblArith <= 360 Then
                geotoArith = (450 - dblArith)
            End If

            If geotoArith > 360 Then
                geotoArith = geotoArith - 360
            ElseIf geotoArith < 0 Then
                geotoArith = geotoArith + 360
            End If

            ConvertToGeographic = geotoArith

ExitProc:

        Catch ex As Exception
            LogError(ex.ToString)
            ConvertToGeographic = 0

        End Try
    End Function

    Private Sub UpdateDateTime(ByRef pFeat As IFeature)
        '   Stamps the capture date and time fields of the given feature
        '   Entries:
        '       pFeat is the feature to be stamped
        '   Exit:
        '       none
        Dim i As Integer
        Dim pField As IField
        Dim pFields As IFields

        Try
            pFields = pFeat.Fields
            For i = 0 To pFields.FieldCount - 1
                pField = pFields.Field(i)
                ' A field matches by name or by alias, and under Option Compare Text the match
                ' ignores case.
                If pField.Name = "CaptureDate" Or pField.AliasName = "CaptureDate" Then
                    pFeat.Value(i) = Today
                End If
                If pField.Name = "CaptureTime" Or pField.AliasName = "CaptureTime" Then
                    ' Stores the time as a four-character 24-hour string; for example, 14:05
                    ' becomes "1405".
                    pFeat.Value(i) = Now.ToString("HHmm")
                End If
            Next

        Catch ex As Exception
            LogError(ex.ToString)

        End Try

    End Sub
#End Region

End Class
