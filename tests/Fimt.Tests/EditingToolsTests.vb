Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The editing tools run from the host's toolbar inside an edit session on a new incident (UTM
''' zone 13N): copies, joins, splits, sector merges, measures and the perimeter sync. The data
''' view shows 800 x 600 m from (500000, 4427000) on 800 x 600 pixels: pixel (x, y) is the map
''' point (500000 + x, 4427600 - y).
''' </summary>
Public Class EditingToolsTests

    ''' <summary>
    ''' Map coordinates of the view's left and top edges: pixel x adds to X0 and pixel y subtracts
    ''' from Y1, so Px(100, 100) is (500100, 4427500).
    ''' </summary>
    Private Const X0 As Double = 500000
    Private Const Y1 As Double = 4427600

    ' ---------------------------------------------------------------- measures and perimeter sync

    <Fact>
    Public Sub MeasuresAreFilledWhenFeaturesAreCreatedAndChanged()
        ' Using disposes the session even when an assertion throws, so editing always stops and
        ' stray dialogs are always checked.
        Using guard = Editing()
            Dim perim = Add("FirePerimeter", Square(500000, 4427000, 1000))
            ' 1000 m x 1000 m in UTM is 1000.8 m2 x 1000 on the ground: 100.08 ha, 247.36 acres
            ' (4046 m2 an acre), fire class D (100 to 300 acres).
            Assert.Equal(247.36, CDbl(Value(perim, "AutoAcres")), 2)
            Assert.Equal(100.08, CDbl(Value(perim, "AutoHectares")), 2)
            ' Class 4 is the class D of the note above.
            Assert.Equal(4, CInt(Value(perim, "FireClass")))
            ' This point lies on the zone's central meridian, 105 W, hence the easting of 500000;
            ' the northing is that of 40 N, the same point the fire-point move test expects.
            Dim pt = Add("FirePoint", XY(500000, 4427757.22))
            Assert.Equal(40.0, CDbl(Value(pt, "AutoLatitude")), 6)
            Assert.Equal(-105.0, CDbl(Value(pt, "AutoLongitude")), 6)
            ' 1000 m on the grid reads as 1000.4 m on the ground: 1000 / 0.9996, the UTM scale on
            ' its central meridian. The area above grows by the square of the same factor.
            Dim fl = Add("FireLine", Shape(False, XY(500000, 4427000), XY(500000, 4428000)))
            Assert.Equal(1000.4, CDbl(Value(fl, "AutoMeters")), 2)
            ' Only the length changed: 500 / 0.9996 = 500.2, so the measure is refreshed on a
            ' change as well as on a create.
            Change(fl, Shape(False, XY(500000, 4427000), XY(500000, 4427500)))
            Assert.Equal(500.2, CDbl(Value(fl, "AutoMeters")), 2)
        End Using
    End Sub

    <Fact>
    Public Sub PerimeterEditsCarryItsSectorAlong()
        Using guard = Editing()
            ' Pixels 100 to 500 make a 400 m square with one sector along its outline.
            AddPerimeter(Pt(100, 100), Pt(500, 100), Pt(500, 500), Pt(100, 500))
            ' Moved 50 m east: the sector moves with it; the perimeter is stamped.
            Dim perim = Features("FirePerimeter").Single()
            ' A copy of the shape is moved 50 m east in map units; the stored feature changes only
            ' through Change.
            Dim moved = CType(perim.ShapeCopy, ITransform2D)
            moved.Move(50, 0)
            Change(perim, CType(moved, IGeometry))
            Dim sector = Features("PerimeterSector").Single()
            ' The sector's west edge was at X0 + 100 and moves with the perimeter to X0 + 150.
            Assert.Equal(X0 + 150, sector.Shape.Envelope.XMin, 6)
            ' The change stamps the perimeter: today's date and a four-digit time.
            Assert.Equal(Today, CDate(Value(Features("FirePerimeter").Single(), "CaptureDate")))
            Assert.Matches("^\d{4}$", CStr(Value(Features("FirePerimeter").Single(), "CaptureTime")))
            ' Its north-east corner pulled 100 m north: the sector follows the new outline.
            perim = Features("FirePerimeter").Single()
            ' The moved square, x 150 to 550, with its north-east corner raised from pixel y 100
            ' to 0, which is 100 m north.
            Dim reshaped = Shape(True, Px(150, 100), Px(550, 0), Px(550, 500), Px(150, 500))
            Change(perim, CType(reshaped, IGeometry))
            Dim boundary = CType(CType(reshaped, ITopologicalOperator).Boundary, IPolyline)
            sector = Features("PerimeterSector").Single()
            ' The sector's length must equal that of the reshaped outline, taken from its
            ' boundary.
            Assert.Equal(boundary.Length, CType(sector.Shape, IPolyline).Length, 6)
            ' Deleted: its sector goes too.
            App.Editor.StartOperation()
            Features("FirePerimeter").Single().Delete()
            App.Editor.StopOperation("Delete")
            Assert.Empty(Features("PerimeterSector"))
        End Using
    End Sub

    <Fact>
    Public Sub MovedAndDeletedFirePolygonsTakeTheirSectorsAndBreaks()
        Using guard = Editing()
            ' Two 200 m squares, at x 100 to 300 and x 500 to 700, both spanning y 100 to 300.
            Dim moved = AddPerimeter(Pt(100, 100), Pt(300, 100), Pt(300, 300), Pt(100, 300))
            Dim deleted = AddPerimeter(Pt(500, 100), Pt(700, 100), Pt(700, 300), Pt(500, 300))
            ' Each outline split into two divisions: two sectors and two breaks a polygon.
            For Each x In {200, 600}
                Click("toolSplitSectorLine")
                ' A two-click line from y 50 to y 150 crosses each square's top edge at x 200 or
                ' 600. finish is False, so no double-click is sent.
                Clicks(BlueLineToDivisionB(), False, Pt(x, 50), Pt(x, 150))
            Next
            ' Each split leaves two sectors and two breaks per polygon: four breaks in all.
            Assert.Equal(4, Features("AssignmentBreak").Count)
            ' Moved 50 m east and 20 m south with the host's Editor > Move...: its sectors and breaks follow.
            SelectFeatures(Layer("FirePerimeter"), moved)
            ' Fill enters 50, -20 in the Move form, meaning 50 m east and 20 m south.
            Menu("Editor", "Move...", New Dialogs().Answer("Move", Sub(f) Fill(f, "50, -20")))
            SelectFeatures(Layer("FirePerimeter"), deleted)
            Menu("Editor", "Delete")
            ' Deleted with Editor > Delete: its sectors and breaks go; the moved one's stay.
            Assert.Equal({moved.OID}, Features("FirePerimeter").Select(Function(f) f.OID))
            Assert.Equal(X0 + 150, Features("FirePerimeter").Single().Shape.Envelope.XMin, 6)
            Dim sectors = Features("PerimeterSector")
            Assert.Equal(2, sectors.Count)
            Assert.All(sectors, Sub(f) Assert.Equal(moved.OID, CInt(Value(f, "PerimeterID"))))
            Dim ends = sectors.Select(Function(f) CType(f.Shape, IPolyline)).SelectMany(Function(l) {l.FromPoint, l.ToPoint})
            Dim breaks = Features("AssignmentBreak")
            Assert.Equal(2, breaks.Count)
            Assert.All(breaks, Sub(f) Assert.Equal(moved.OID, CInt(Value(f, "PerimeterID"))))
            ' Turns a map point back into rounded pixel text, then drops duplicates and sorts:
            ' (500150, 4427480) becomes 150,120.
            Dim corners = Function(points As IEnumerable(Of IPoint)) points.Select(Function(p) $"{p.X - X0:0},{Y1 - p.Y:0}").Distinct().OrderBy(Function(c) c)
            ' The left square's breaks were at its start corner (100, 100) and the cut (200, 100).
            ' Moved 50 east and 20 south, they are at (150, 120) and (250, 120), and the sectors
            ' end at the same two points.
            Assert.Equal({"150,120", "250,120"}, corners(ends))
            Assert.Equal({"150,120", "250,120"}, corners(breaks.Select(Function(b) CType(b.Shape, IPoint))))
        End Using
    End Sub

    ' ---------------------------------------------------------------- copies

    <Fact>
    Public Sub CopyToFirelinesFromAnotherLayerAndFromAnIncidentCopy()
        Using guard = Editing()
            ' Two 200 m roads outside the incident, along pixel y 100 and y 200.
            Dim roads = OtherLayer("Roads", Shape(False, Px(100, 100), Px(300, 100)), Shape(False, Px(100, 200), Px(300, 200)))
            SelectFeatures(roads, Features(roads).ToArray())
            Dim answers As New Dialogs()
            answers.Answer("Copy to Firelines",
                Sub(f)
                    Dialogs.Ctl(Of TextBox)(f, "txtLabel").Text = "Dozer"
                    Dialogs.Press(f, "cmdOK")
                End Sub).Message("OK")
            ' The attribute form is answered first, then the message box with the count.
            Click("cmdCopyToFireLines", answers)
            Assert.Contains("2 Feature(s) copied", answers.Messages.Single())
            Dim lines = Features("FireLine")
            Assert.Equal({"Dozer", "Dozer"}, lines.Select(Function(l) CStr(Value(l, "Label"))))
            Assert.Equal(200.0, CType(lines(0).Shape, IPolyline).Length, 6)
            ' The incident's own class in a copy of its geodatabase is in its own format: attributes go across.
            Dim copy = FimtCopy("Fireline")
            ' FimtCopy saved the two firelines, so the copy holds them; the first one, labelled
            ' Dozer, is selected.
            SelectFeatures(copy, Features(copy)(0))
            ' For a class already in the incident's format no attribute form is queued, only the
            ' message box.
            answers = New Dialogs().Message("OK")
            Click("cmdCopyToFireLines", answers)
            Assert.Contains("are in FIMT Format", answers.Messages.Single())
            Dim copied = Features("FireLine").Last()
            ' OIDs 1 and 2 went to the copied roads, so the new line is 3.
            Assert.Equal(3, copied.OID)
            Assert.Equal("Dozer", Value(copied, "Label"))
            Assert.Equal(200.0, CType(copied.Shape, IPolyline).Length, 6)
        End Using
    End Sub

    <Fact>
    Public Sub CopyToFirelinesInFimtFormatKeepsCodedFields()
        Using guard = Editing()
            ' Coded values are given directly, FLType 1 and DivisionID 2, and then come back
            ' through a copy of the geodatabase.
            Add("FireLine", Shape(False, Px(100, 100), Px(300, 100)), "FLType", 1, "DivisionID", 2)
            Dim copy = FimtCopy("Fireline")
            SelectFeatures(copy, Features(copy).Single())
            Click("cmdCopyToFireLines", New Dialogs().Message("OK"))
            Dim copied = Features("FireLine").Last()
            Assert.Equal(1, CInt(Value(copied, "FLType")))
            Assert.Equal(2, CInt(Value(copied, "DivisionID")))
        End Using
    End Sub

    <Fact>
    Public Sub CopyToFirePolygonAddsASectorPerRing()
        Using guard = Editing()
            ' One 400 m square polygon in a layer of another geodatabase.
            Dim burns = OtherLayer("Burns", Square(X0 + 100, Y1 - 500, 400))
            SelectFeatures(burns, Features(burns).Single())
            Click("cmdCopyToFirePerimeter", New Dialogs().Answer("Fire Perimeter Attributes",
                Sub(f)
                    Dialogs.Ctl(Of TextBox)(f, "txtLabel").Text = "Burn 1"
                    Dialogs.Press(f, "cmdOk")
                End Sub))
            Dim perim = Features("FirePerimeter").Single()
            Assert.Equal("Burn 1", Value(perim, "Label"))
            ' 400 x 400 = 160000 m2. Its single ring gives one 1600 m sector, tied to the polygon
            ' by PerimeterID.
            Assert.Equal(160000.0, CType(perim.Shape, IArea).Area, 3)
            Dim sector = Features("PerimeterSector").Single()
            Assert.Equal(perim.OID, CInt(Value(sector, "PerimeterID")))
            Assert.Equal(1600.0, CType(sector.Shape, IPolyline).Length, 6)
            ' From a copy of the incident: the polygon and its attributes come across.
            Dim copy = FimtCopy("FirePolygon")
            SelectFeatures(copy, Features(copy).Single())
            ' The form opens again for the copied polygon, and OK keeps the label the copy
            ' carries, Burn 1.
            Click("cmdCopyToFirePerimeter", New Dialogs().Answer("Fire Perimeter Attributes", Sub(f) Dialogs.Press(f, "cmdOk")))
            Assert.Equal({"Burn 1", "Burn 1"}, Features("FirePerimeter").Select(Function(x) CStr(Value(x, "Label"))))
            ' Each copied polygon gets its own sector, two in all.
            Assert.Equal(2, Features("PerimeterSector").Count)
        End Using
    End Sub

    <Fact>
    Public Sub CopyToFirepointsFromAnotherLayerAndFromAnIncidentCopy()
        Using guard = Editing()
            ' Two well points, at pixels (100, 100) and (200, 100).
            Dim wells = OtherLayer("Wells", Px(100, 100), Px(200, 100))
            SelectFeatures(wells, Features(wells).ToArray())
            Dim answers = New Dialogs().Answer("Fire Point Attributes",
                Sub(f)
                    Dialogs.Ctl(Of TextBox)(f, "TextBox0_PointLabel").Text = "Well"
                    Dialogs.Press(f, "cmdOK")
                End Sub).Message("OK")
            Click("cmdCopyToFirePoints", answers)
            Assert.Contains("2 feature(s) copied", answers.Messages.Single())
            Dim points = Features("FirePoint")
            Assert.Equal({"Well", "Well"}, points.Select(Function(x) CStr(Value(x, "Label"))))
            ' The second point is at pixel x 200, which is X0 + 200.
            Assert.Equal(X0 + 200, CType(points(1).Shape, IPoint).X, 6)
            Dim copy = FimtCopy("Firepoint")
            SelectFeatures(copy, Features(copy)(0))
            answers = New Dialogs().Message("OK")
            Click("cmdCopyToFirePoints", answers)
            Assert.Contains("are in FIMT Format", answers.Messages.Single())
            Assert.Equal("Well", Value(Features("FirePoint").Last(), "Label"))
            ' Two points come from the wells and one from the copy, three in all.
            Assert.Equal(3, Features("FirePoint").Count)
        End Using
    End Sub

    ' ---------------------------------------------------------------- joins, merges, splits

    <Fact>
    Public Sub JoinFirelinesMakesOneLineOfContiguousOnes()
        Using guard = Editing()
            ' A runs 200 m east to pixel (300, 100), where B starts and runs 200 m south, so the
            ' joined line is 400 m long.
            Dim a = Add("FireLine", Shape(False, Px(100, 100), Px(300, 100)))
            Dim b = Add("FireLine", Shape(False, Px(300, 100), Px(300, 300)))
            SelectFeatures(Layer("FireLine"), a, b)
            Click("cmdJoinFireLines", New Dialogs().Answer("Join Firelines",
                Sub(f)
                    Dialogs.Ctl(Of TextBox)(f, "txtLabel").Text = "Joined"
                    Dialogs.Press(f, "cmdOK")
                End Sub))
            Dim joined = Features("FireLine").Single()
            Assert.Equal("Joined", Value(joined, "Label"))
            Assert.Equal(400.0, CType(joined.Shape, IPolyline).Length, 6)
        End Using
    End Sub

    <Fact>
    Public Sub JoinFirelinesRefusesLinesThatDoNotMeet()
        Using guard = Editing()
            Dim a = Add("FireLine", Shape(False, Px(100, 100), Px(300, 100)))
            ' B starts at pixel x 301, 1 m from A's end, so the two lines do not meet.
            Dim b = Add("FireLine", Shape(False, Px(301, 100), Px(300, 300)))
            SelectFeatures(Layer("FireLine"), a, b)
            Dim answers = New Dialogs().Message("OK")
            Click("cmdJoinFireLines", answers)
            ' The message breaks its line with CR LF; removing the CR leaves the LF that the
            ' expected text holds.
            Assert.Contains("not" & vbLf & "contiguous", answers.Messages.Single().Replace(vbCr, ""))
            ' The join is refused and both lines remain.
            Assert.Equal(2, Features("FireLine").Count)
        End Using
    End Sub

    <Fact>
    Public Sub PerimeterToLineWritesTheOutlineIntoTheChosenLayer()
        Using guard = Editing()
            ' The perimeter carries a zone and a division, which should be copied onto the line.
            Dim perim = Add("FirePerimeter", Square(X0 + 100, Y1 - 500, 400), "ZoneID", "West", "DivisionID", 3)
            SelectFeatures(Layer("FirePerimeter"), perim)
            Click("cmdPerimeterToLine", New Dialogs().Answer("Fire Perimeter to Line",
                Sub(f)
                    Dim list = Dialogs.Ctl(Of ListBox)(f, "lstCurrentLayers")
                    ' The target layer is picked by its name in the form's list.
                    list.SelectedIndex = list.FindStringExact(Layer("FireLine").Name)
                    Dialogs.Press(f, "cmdOK")
                End Sub))
            Dim line = Features("FireLine").Single()
            Assert.Equal(1600.0, CType(line.Shape, IPolyline).Length, 6)
            ' The line must match the polygon's boundary in shape, not only in length.
            Assert.True(CType(line.Shape, IRelationalOperator).Equals(CType(perim.Shape, ITopologicalOperator).Boundary))
            ' Both attributes come across; DivisionID 3 is compared as text.
            Assert.Equal({"West", "3"}, {CStr(Value(line, "ZoneID")), CStr(Value(line, "DivisionID"))})
        End Using
    End Sub

    <Fact>
    Public Sub SplitFirelineCutsItWhereTheDrawnLineCrosses()
        Using guard = Editing()
            Add("FireLine", Shape(False, Px(100, 100), Px(500, 100)), "Label", "Line A")
            Click("toolSplitFireLines")
            ' The cut line crosses the fireline at pixel x 200, and the form is accepted as it
            ' opens.
            Clicks(New Dialogs().Answer("Split Fireline", Sub(f) Dialogs.Press(f, "cmdOK")), False, Pt(200, 50), Pt(200, 150))
            Dim lengths = Features("FireLine").Select(Function(l) CType(l.Shape, IPolyline).Length).OrderBy(Function(x) x)
            ' The 400 m line, cut 100 m from its start, gives pieces of 100 and 300 m, compared
            ' sorted and rounded.
            Assert.Equal({100.0, 300.0}, lengths.Select(Function(x) Math.Round(x, 6)))
        End Using
    End Sub

    <Fact>
    Public Sub SplitAssignmentLineOfOneAssignmentIsDissolvedAgain()
        Using guard = Editing()
            AddPerimeter(Pt(100, 100), Pt(500, 100), Pt(500, 500), Pt(100, 500))
            Click("toolSplitSectorLine")
            ' Accepted without changing either piece's assignment.
            Clicks(New Dialogs().Answer("Split Assignment Line", Sub(f) Dialogs.Press(f, "cmdOK")), False, Pt(300, 50), Pt(300, 150))
            ' Both parts keep the sector's assignment, so the dissolve joins them and no break is made.
            Dim sector = Features("PerimeterSector").Single()
            ' The single sector is again the whole 1600 m outline.
            Assert.Equal(1600.0, CType(sector.Shape, IPolyline).Length, 6)
            Assert.Empty(Features("AssignmentBreak"))
        End Using
    End Sub

    <Fact>
    Public Sub UpdateAssignmentBreaksDissolvesSectorsAndBreaksWhereAssignmentsDiffer()
        Using guard = Editing()
            Dim perim = AddPerimeter(Pt(100, 100), Pt(500, 100), Pt(500, 500), Pt(100, 500))
            ' The outline in three pieces: the first and third of division 1, the second of division 2.
            App.Editor.StartOperation()
            ' The sector made with the perimeter is deleted so that three pieces can replace it.
            Features("PerimeterSector").Single().Delete()
            App.Editor.StopOperation("Delete")
            ' The top is 400 m, the east side 400 m, and the bottom with the west side 800 m,
            ' ending at (100, 100) where the top piece starts.
            Dim pieces = {Shape(False, Px(100, 100), Px(500, 100)), Shape(False, Px(500, 100), Px(500, 500)), Shape(False, Px(500, 500), Px(100, 500), Px(100, 100))}
            For i = 0 To 2
                ' Pairs of field name and value; only the middle piece gets division 2.
                Add("PerimeterSector", pieces(i), "PerimeterID", perim.OID, "ZoneID", "Unassigned", "BranchID", 0, "DivisionID", If(i = 1, 2, 1), "SectorID", 0)
            Next
            ' The two division 1 pieces meet at (100, 100) and dissolve into one 1200 m sector,
            ' while division 2's piece stays at 400 m.
            Click("cmdMergeSectorLines")
            Dim sectors = Features("PerimeterSector").OrderBy(Function(f) CInt(Value(f, "DivisionID"))).ToList()
            Assert.Equal({1, 2}, sectors.Select(Function(f) CInt(Value(f, "DivisionID"))))
            Assert.Equal({1200.0, 400.0}, sectors.Select(Function(f) Math.Round(CType(f.Shape, IPolyline).Length, 6)))
            ' Breaks of the division level where division 2 starts and ends, none where the pieces of 1 met.
            Dim breaks = Features("AssignmentBreak")
            Assert.Equal(2, breaks.Count)
            Dim corners = breaks.Select(Function(b) CType(b.Shape, IPoint)).Select(Function(p) $"{p.X - X0:0},{Y1 - p.Y:0}").OrderBy(Function(x) x)
            ' The breaks sit at the two ends of division 2's piece.
            Assert.Equal({"500,100", "500,500"}, corners)
            Assert.All(breaks, Sub(b) Assert.Equal(2, CInt(Value(b, "BreakType"))))
            Assert.All(breaks, Sub(b) Assert.Equal(perim.OID, CInt(Value(b, "PerimeterID"))))
        End Using
    End Sub

    <Fact>
    Public Sub UpdateAssignmentBreaksLeavesTheMergedAwaySectorOutOfTheSelection()
        Using guard = Editing()
            Dim perim = AddPerimeter(Pt(100, 100), Pt(500, 100), Pt(500, 500), Pt(100, 500))
            ' Two halves of one assignment, which the merge replaces by one sector; a half and a fireline selected.
            App.Editor.StartOperation()
            ' The perimeter's sector is replaced by two 800 m halves with the same assignment.
            Features("PerimeterSector").Single().Delete()
            App.Editor.StopOperation("Delete")
            For Each half In {Shape(False, Px(100, 100), Px(500, 100), Px(500, 500)), Shape(False, Px(500, 500), Px(100, 500), Px(100, 100))}
                Add("PerimeterSector", half, "PerimeterID", perim.OID, "ZoneID", "Unassigned", "BranchID", 0, "DivisionID", 1, "SectorID", 0)
            Next
            ' Selects the second half, which the merge then removes.
            SelectFeatures(Layer("PerimeterSector"), Features("PerimeterSector").Last())
            ' Add returns the stored fireline, which joins the line layer's selection without
            ' clearing the selected sector.
            CType(Layer("FireLine"), IFeatureSelection).Add(Add("FireLine", Shape(False, Px(100, 50), Px(500, 50))))
            ' The merge joins the halves into one sector, so the selected half no longer exists.
            Click("cmdMergeSectorLines")
            ' Copy to Firelines walks the selection's shapes for its Enabled: only the fireline is left.
            Guarded(Sub()
                        Assert.Equal(1, App.MxDocument.FocusMap.SelectionCount)
                        Assert.True(Item("cmdCopyToFireLines").Command.Enabled)
                    End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub SplitAssignmentLineWithANewAssignmentLeavesTwoSectorsAndTheirBreaks()
        Using guard = Editing()
            AddPerimeter(Pt(100, 100), Pt(500, 100), Pt(500, 500), Pt(100, 500))
            Click("toolSplitSectorLine")
            ' The cut at pixel x 300 crosses the top edge, and the blue piece is given division B.
            Clicks(BlueLineToDivisionB(), False, Pt(300, 50), Pt(300, 150))
            Dim sectors = Features("PerimeterSector").OrderBy(Function(x) CInt(Value(x, "DivisionID"))).ToList()
            ' The other piece keeps DivisionID 0, the value the sector was created with.
            Assert.Equal({0, 2}, sectors.Select(Function(x) CInt(Value(x, "DivisionID"))))
            ' The blue piece runs from the cut back to where the outline was drawn from.
            Assert.Equal({1400.0, 200.0}, sectors.Select(Function(x) Math.Round(CType(x.Shape, IPolyline).Length, 6)))
            Dim breaks = Features("AssignmentBreak")
            Dim corners = breaks.Select(Function(b) CType(b.Shape, IPoint)).Select(Function(p) $"{p.X - X0:0},{Y1 - p.Y:0}").OrderBy(Function(x) x)
            ' Breaks at the start corner (100, 100) and at the cut (300, 100), the two ends of the
            ' 200 m blue piece; the rest is 1600 - 200 = 1400 m.
            Assert.Equal({"100,100", "300,100"}, corners)
            Assert.All(breaks, Sub(x) Assert.Equal(2, CInt(Value(x, "BreakType"))))
        End Using
    End Sub

    ' ---------------------------------------------------------------- helpers

    ''' <summary>The Split Assignment Line dialog answered: the blue piece assigned to division B.</summary>
    Private Shared Function BlueLineToDivisionB() As Dialogs
        ' Two answers queued in the order their forms open: the split form first, then Assign to
        ' Units.
        Return New Dialogs().Answer("Split Assignment Line",
            Sub(f)
                ' The blue piece's assignment is changed before OK is pressed.
                Dialogs.Press(f, "cmdChangeBlue")
                Dialogs.Press(f, "cmdOK")
            End Sub).Answer("Assign to Units",
            Sub(f)
                Dialogs.Ctl(Of CheckBox)(f, "chkDivision").CheckState = CheckState.Checked
                ' Picks index 2 of the division list, from which the tests expect DivisionID 2.
                ' The CheckState is set directly, as Tick does in EditingTests.
                Dialogs.Ctl(Of ComboBox)(f, "cmbDivision").SelectedIndex = 2
                Dialogs.Press(f, "cmdOK")
            End Sub)
    End Function

    ''' <summary>A layer of a class in a new personal geodatabase, in the incident's spatial reference, added to the map.</summary>
    Private Shared Function OtherLayer(ByVal name As String, ParamArray shapes() As IGeometry) As IFeatureLayer
        ' A new folder on each call, named from 8 hex digits of a GUID, so geodatabases from
        ' different calls never share a path.
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "other_" & Guid.NewGuid().ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(dir)
        Dim factory As IWorkspaceFactory = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory()
        factory.Create(dir, "other.mdb", Nothing, 0)
        Dim ws = factory.OpenFromFile(IO.Path.Combine(dir, "other.mdb"), 0)
        ' Uses the incident's spatial reference so the shapes line up with its features.
        Dim sr = CType(Layer("FirePerimeter").FeatureClass, IGeoDataset).SpatialReference
        Dim fields As IFieldsEdit = New FieldsClass()
        Dim oid As IFieldEdit = New FieldClass()
        oid.Name = "OBJECTID"
        oid.Type = esriFieldType.esriFieldTypeOID
        fields.AddField(oid)
        Dim def As IGeometryDefEdit = New GeometryDefClass()
        ' The geometry type comes from the first shape, so at least one shape must be given and
        ' every shape must be of that type.
        def.GeometryType = shapes(0).GeometryType
        def.SpatialReference = sr
        Dim shape As IFieldEdit = New FieldClass()
        shape.Name = "SHAPE"
        shape.Type = esriFieldType.esriFieldTypeGeometry
        shape.GeometryDef = def
        fields.AddField(shape)
        ' Created through late binding on the workspace object, as a simple feature class whose
        ' shape field is SHAPE.
        Dim fc As IFeatureClass = CObj(ws).CreateFeatureClass(name, fields, Nothing, Nothing, esriFeatureType.esriFTSimple, "SHAPE", "")
        For Each g In shapes
            ' Each shape takes the spatial reference before it is stored.
            g.SpatialReference = sr
            Dim f = fc.CreateFeature()
            f.Shape = g
            f.Store()
        Next
        Return AddLayer(fc)
    End Function

    ''' <summary>The class of a copy of the incident's geodatabase (edits saved first), as a layer added to the map.</summary>
    Private Shared Function FimtCopy(ByVal className As String) As IFeatureLayer
        ' Edits are saved first so that the copied file holds the features made in the session.
        App.Editor.SaveEdits()
        Dim source = CType(App.Editor.EditWorkspace, IWorkspace).PathName
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "copy_" & Guid.NewGuid().ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(dir)
        Dim target = IO.Path.Combine(dir, "copy.mdb")
        ' The geodatabase file is copied whole, and the copy is opened as a workspace of its own.
        IO.File.Copy(source, target)
        Dim ws As IFeatureWorkspace = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory().OpenFromFile(target, 0)
        Return AddLayer(ws.OpenFeatureClass(className))
    End Function

    Private Shared Function AddLayer(ByVal fc As IFeatureClass) As IFeatureLayer
        Dim fl As IFeatureLayer = New FeatureLayerClass()
        fl.FeatureClass = fc
        ' The layer takes the class's alias as its name.
        fl.Name = fc.AliasName
        App.MxDocument.FocusMap.AddLayer(fl)
        Return fl
    End Function

    ''' <summary>
    ''' A new incident with an edit session started by Edit Incident; disposing the session stops
    ''' editing and fails the test when a message box opened that no answer awaited.
    ''' </summary>
    Private Shared Function Editing() As Session
        ' Stops any session a failed test left open.
        StopEditing()
        EditNewIncident(X0, Y1)
        Return New Session()
    End Function

    Private NotInheritable Class Session
        Implements IDisposable
        ''' <summary>
        ''' No answers are queued, so the guard only records and closes a modal form left open for
        ''' 20 ticks of 50 ms, about a second.
        ''' </summary>
        Public ReadOnly Guard As New Dialogs()
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Pending messages run, the timer stops and editing stops before the check, so a
            ' failing check still leaves no session open.
            Application.DoEvents()
            Guard.Dispose()
            StopEditing()
            Assert.Empty(Guard.Unexpected)
        End Sub
    End Class

    Private Shared Sub StopEditing()
        App.Editor.StopEditing(True)
        App.CurrentTool = Nothing
    End Sub

    ''' <summary>The incident's layer of this key.</summary>
    Private Shared Function Layer(ByVal key As String) As IFeatureLayer
        ' The layer the add-in's layer lookup holds as current for the key.
        Return Fimt.modCom_Mx.GetFIMTLayerInfo(App, key).CurrentLayer
    End Function

    ''' <summary>Stores a new feature of the incident layer in an edit operation.</summary>
    Private Shared Function Add(ByVal key As String, ByVal shape As IGeometry, ParamArray values() As Object) As IFeature
        Dim fc = Layer(key).FeatureClass
        ' The shape takes the class's spatial reference before it is stored.
        shape.SpatialReference = CType(fc, IGeoDataset).SpatialReference
        App.Editor.StartOperation()
        Dim f = fc.CreateFeature()
        f.Shape = shape
        ' values holds name and value pairs: "FLType", 1, "DivisionID", 2 sets two fields.
        For i = 0 To values.Length - 1 Step 2
            f.Value(f.Fields.FindField(CStr(values(i)))) = values(i + 1)
        Next
        f.Store()
        App.Editor.StopOperation("Add")
        Return f
    End Function

    ''' <summary>Gives the feature a new shape and stores it in an edit operation.</summary>
    Private Shared Sub Change(ByVal f As IFeature, ByVal shape As IGeometry)
        ' The new shape takes the old shape's spatial reference.
        shape.SpatialReference = f.Shape.SpatialReference
        App.Editor.StartOperation()
        f.Shape = shape
        f.Store()
        App.Editor.StopOperation("Change")
    End Sub

    Private Shared Function Value(ByVal f As IFeature, ByVal field As String) As Object
        Return f.Value(f.Fields.FindField(field))
    End Function

    ''' <summary>The features of the incident layer of this key, in OID order.</summary>
    Private Shared Function Features(ByVal key As String) As List(Of IFeature)
        Return Features(Layer(key))
    End Function

    Private Shared Function Features(ByVal fl As IFeatureLayer) As List(Of IFeature)
        Dim result As New List(Of IFeature)
        ' No filter and a non-recycling cursor, so each feature kept in the list is an object of
        ' its own.
        Dim cursor = fl.FeatureClass.Search(Nothing, False)
        Dim f = cursor.NextFeature()
        While f IsNot Nothing
            result.Add(f)
            f = cursor.NextFeature()
        End While
        Return result
    End Function

    ''' <summary>Selects the features as the host's Select Features tool does.</summary>
    Private Shared Sub SelectFeatures(ByVal layer As IFeatureLayer, ParamArray features() As IFeature)
        Dim map = App.MxDocument.FocusMap
        ' Every feature layer's selection is cleared first, so only the given features remain
        ' selected.
        For Each fl In ArcMap.MapView.FeatureLayers(map)
            CType(fl, IFeatureSelection).Clear()
        Next
        Dim sel = CType(layer, IFeatureSelection)
        For Each f In features
            sel.Add(f)
        Next
        ' The layer, the map and the editor are each told of the change, because the commands read
        ' the selection to decide their Enabled state.
        sel.SelectionChanged()
        CType(map, ISelectionEvents).SelectionChanged()
        App.Editor.SelectionChanged()
    End Sub

    ''' <summary>The map point of the view's pixel.</summary>
    Private Shared Function Px(ByVal x As Integer, ByVal y As Integer) As IPoint
        Return XY(X0 + x, Y1 - y)
    End Function

    ''' <summary>
    ''' Clicks the current tool at each pixel as a mouse does, then double-clicks the last one
    ''' when asked (a sketch's end); answers the dialogs that open.
    ''' </summary>
    Private Shared Sub Clicks(ByVal dialogs As Dialogs, ByVal finish As Boolean, ParamArray pixels() As Drawing.Point)
        Using dialogs
            Dim tool = CType(App.CurrentTool, ArcMap.CommandItem).Tool
            For Each p In pixels
                ' Sends a move before each press, as a real mouse does.
                tool.OnMouseMove(0, 0, p.X, p.Y)
                tool.OnMouseDown(1, 0, p.X, p.Y)
                tool.OnMouseUp(1, 0, p.X, p.Y)
            Next
            ' Split tools end on their second click; sketches also need the double-click.
            If finish Then
                Dim last = pixels.Last()
                tool.OnMouseDown(1, 0, last.X, last.Y)
                tool.OnDblClick()
                tool.OnMouseUp(1, 0, last.X, last.Y)
            End If
            ' Runs pending messages before the checks, as Sketch does in EditingTests.
            Application.DoEvents()
            Assert.True(dialogs.Unexpected.Count = 0, String.Join(vbLf, dialogs.Unexpected))
            Assert.True(dialogs.Done, "not every dialog opened")
        End Using
    End Sub

    Private Shared Function Pt(ByVal x As Integer, ByVal y As Integer) As Drawing.Point
        Return New Drawing.Point(x, y)
    End Function

    ''' <summary>Draws a fire polygon (and its sector) with Create Fire Polygon's sketch.</summary>
    Private Shared Function AddPerimeter(ParamArray pixels() As Drawing.Point) As IFeature
        Click("cmdCreateFirePerimeter")
        Clicks(New Dialogs().Answer("Fire Perimeter Attributes", Sub(f) Dialogs.Press(f, "cmdOk")), True, pixels)
        ' The newest polygon is the last one stored.
        Return Features("FirePerimeter").Last()
    End Function

End Class
