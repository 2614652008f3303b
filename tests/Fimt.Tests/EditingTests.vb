Imports System.Windows.Forms
Imports ArcMap
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The editing jobs, run from the host's toolbar in an edit session on a new incident. The data
''' view shows 800 x 600 m of UTM 13N from (500000, 4427000) on 800 x 600 pixels, so pixel (x, y)
''' is the map point (500000 + x, 4427600 - y).
''' </summary>
Public Class EditingTests

    ''' <summary>
    ''' Map coordinates of the view's left and top edges. A pixel's x adds to X0 and its y subtracts
    ''' from Y1, because screen y grows downward: pixel (100, 200) is the map point (500100,
    ''' 4427400).
    ''' </summary>
    Private Const X0 As Double = 500000
    Private Const Y1 As Double = 4427600

    ''' <summary>
    ''' A one-click point sketch of the Helispot type, checking the stored type code, name, label,
    ''' exact position and the annotation row made from the label.
    ''' </summary>
    <Fact>
    Public Sub CreateFirePointWritesThePointAndItsLabel()
        Edit(Sub(ws)
                 Click("cmdAddFirePoint")
                 ' The Dialogs timer starts in its constructor, so the answers must be queued
                 ' before Sketch clicks the map and the attribute form opens modally inside the
                 ' tool's mouse handler.
                 Dim answers As New Dialogs()
                 answers.Answer("Fire Point Attributes",
                     Sub(f)
                         Choose(f, "cmbSubType", "Helispot")   ' asks a name
                         Dialogs.Ctl(Of TextBox)(f, "TextBox1_PointName").Text = "H-7"
                         Dialogs.Ctl(Of TextBox)(f, "TextBox0_PointLabel").Text = "H7"
                         Dialogs.Press(f, "cmdOK")
                     End Sub)
                 ' One pixel only: Sketch clicks once and sends no double-click, which is how a
                 ' point sketch ends.
                 Sketch(answers, {New Drawing.Point(100, 200)})
                 Dim fp = Rows(ws, "Firepoint").Single()
                 ' The type is chosen by its shown text but stored as its code, 5 for Helispot
                 ' here.
                 Assert.Equal(5, CInt(fp.Value(fp.Fields.FindField("PTType"))))
                 Assert.Equal("H-7", fp.Value(fp.Fields.FindField("PointName")))
                 Assert.Equal("H7", fp.Value(fp.Fields.FindField("Label")))
                 ' Pixel (100, 200) maps to (500100, 4427400), and both coordinates are compared
                 ' to six decimals.
                 Dim p As IPoint = CType(fp, IFeature).Shape
                 Assert.Equal(X0 + 100, p.X, 6)
                 Assert.Equal(Y1 - 200, p.Y, 6)
                 ' Storing the point also writes an AnnoPoints row whose text is the label, not
                 ' the point name.
                 Dim anno = Rows(ws, "AnnoPoints").Single()
                 Assert.Equal("H7", anno.Value(anno.Fields.FindField("TextString")))
             End Sub)
    End Sub

    ''' <summary>
    ''' The longitude carries a W and the latitude no hemisphere letter; the check expects 40.5, so
    ''' a bare latitude is read as north.
    ''' </summary>
    <Fact>
    Public Sub CreateFirePointByLatLongInDmsNad27()
        Edit(Sub(ws)
                 Dim answers As New Dialogs()
                 ' Answers are queued in the order the forms open: the coordinate input first,
                 ' then the attribute form, which is accepted with its defaults.
                 answers.Answer("Latitude & Longitude Input",
                     Sub(f)
                         Dialogs.Ctl(Of RadioButton)(f, "optCF_DMS").Checked = True
                         Dialogs.Ctl(Of RadioButton)(f, "optNAD27").Checked = True
                         Dialogs.Ctl(Of TextBox)(f, "txtlat").Text = "40 30 00"
                         Dialogs.Ctl(Of TextBox)(f, "txtLong").Text = "105 30 00 W"
                         Dialogs.Press(f, "cmdOK")
                     End Sub)
                 answers.Answer("Fire Point Attributes", Sub(f) Dialogs.Press(f, "cmdOK"))
                 Click("cmdAddFirePointByLatLong", answers)
                 ' NAD27 is turned into WGS84 by the add-in's datum shift: about 2" west here.
                 Dim fp = Rows(ws, "Firepoint").Single()
                 ' 40 30 00 is 40.5 degrees; comparing to 4 decimals allows 0.00005 either way.
                 Assert.Equal(40.5, CDbl(fp.Value(fp.Fields.FindField("AutoLatitude"))), 4)
                 ' 105 30 00 W is -105.5, and the expected -105.5006 is 0.0006 degrees further
                 ' west: 0.0006 x 3600 = 2.16 seconds.
                 Assert.Equal(-105.5006, CDbl(fp.Value(fp.Fields.FindField("AutoLongitude"))), 4)
             End Sub)
    End Sub

    ''' <summary>
    ''' The error box is queued after the input form, and Messages.Single both reads its text and
    ''' proves exactly one message box was answered.
    ''' </summary>
    <Fact>
    Public Sub FirePointByLatLongRefusesALatitudeBeyond90()
        Edit(Sub(ws)
                 Dim answers As New Dialogs()
                 answers.Answer("Latitude & Longitude Input",
                     Sub(f)
                         Dialogs.Ctl(Of RadioButton)(f, "optCF_DD").Checked = True
                         Dialogs.Ctl(Of TextBox)(f, "txtlat").Text = "95"
                         Dialogs.Ctl(Of TextBox)(f, "txtLong").Text = "-105"
                         Dialogs.Press(f, "cmdOK")
                     End Sub).Message("OK")
                 Click("cmdAddFirePointByLatLong", answers)
                 Assert.Contains("Invalid coordinate or coordinate format!", answers.Messages.Single())
                 Assert.Empty(Rows(ws, "Firepoint"))
             End Sub)
    End Sub

    ''' <summary>
    ''' Places a point at pixel (100, 200), selects it, then moves it to 40 N 105 W through the
    ''' coordinate dialog.
    ''' </summary>
    <Fact>
    Public Sub MoveFirePointToLatLong()
        Edit(Sub(ws)
                 AddFirePoint(New Drawing.Point(100, 200))
                 SelectAt(New Drawing.Point(100, 200))
                 ' Set inside the answer, which runs on the form's message loop, and read only
                 ' after Click has returned.
                 Dim shown As String = Nothing
                 Dim answers As New Dialogs()
                 answers.Answer("Latitude & Longitude Input",
                     Sub(f)
                         shown = Dialogs.Ctl(Of TextBox)(f, "txtlat").Text
                         Dialogs.Ctl(Of TextBox)(f, "txtlat").Text = "40"
                         Dialogs.Ctl(Of TextBox)(f, "txtLong").Text = "-105"
                         Dialogs.Press(f, "cmdOK")
                     End Sub)
                 Click("cmdMoveFirePointToLatLong", answers)
                 ' The dialog showed where the point was: (500100, 4427400) is about 39.9964 N.
                 Assert.StartsWith("39.996", shown)
                 ' 105 W is the central meridian of UTM zone 13, so the easting is the false
                 ' easting 500000; 4427757.22 is the northing of 40 N, the same pair
                 ' EditingToolsTests uses for the measures.
                 Dim p As IPoint = CType(Rows(ws, "Firepoint").Single(), IFeature).Shape
                 Assert.Equal(500000, p.X, 2)
                 Assert.Equal(4427757.22, p.Y, 2)
             End Sub)
    End Sub

    ''' <summary>
    ''' A three-pixel sketch: (100, 100) to (400, 100) is 300 m, and on to (400, 300) is another 200
    ''' m.
    ''' </summary>
    <Fact>
    Public Sub CreateFirelineFromTheSketch()
        Edit(Sub(ws)
                 Click("cmdCreateFireLine")
                 Dim answers As New Dialogs()
                 ' Read inside the answer before Choose changes the box, so it holds what the form
                 ' opened with.
                 Dim preset As String = Nothing
                 answers.Answer("Create Fireline",
                     Sub(f)
                         preset = Dialogs.Ctl(Of ComboBox)(f, "cmbType").Text
                         Choose(f, "cmbType", "Completed Hand Line")
                         Dialogs.Ctl(Of TextBox)(f, "txtWidth").Text = "3"
                         Dialogs.Ctl(Of TextBox)(f, "txtLabel").Text = "Line A"
                         Dialogs.Press(f, "cmdOK")
                     End Sub)
                 Sketch(answers, {New Drawing.Point(100, 100), New Drawing.Point(400, 100), New Drawing.Point(400, 300)})
                 ' The dialog opens on the field's default type.
                 Assert.Equal("Completed Dozer Line", preset)
                 Dim line = Rows(ws, "Fireline").Single()
                 ' The chosen text is stored as its code, 2 for Completed Hand Line.
                 Assert.Equal(2, CInt(line.Value(line.Fields.FindField("FLType"))))
                 Assert.Equal(3.0, CDbl(line.Value(line.Fields.FindField("LineWidth"))))
                 Assert.Equal("Line A", line.Value(line.Fields.FindField("Label")))
                 Dim shape As IPolyline = CType(line, IFeature).Shape
                 ' 300 + 200 = 500 m. FromPoint is the first click (x 500100) and ToPoint the last
                 ' (y 4427300), so the vertices keep the click order.
                 Assert.Equal(500.0, shape.Length, 6)
                 Assert.Equal(X0 + 100, shape.FromPoint.X, 6)
                 Assert.Equal(Y1 - 300, shape.ToPoint.Y, 6)
             End Sub)
    End Sub

    ''' <summary>
    ''' Draws a 400-pixel square and checks the polygon's label, the name fields, its class from the
    ''' area, the size shown on the form and the sector along its outline.
    ''' </summary>
    <Fact>
    Public Sub CreateFirePolygonWithAreaClassAndSector()
        Edit(Sub(ws)
                 Dim size As String = Nothing
                 ' The fire's name, number and unit come from the task, with Update Fire Names' auto-update off.
                 AutoUpdateFireName(False)
                 ' Auto-update is switched off before the command, and the Finally below switches
                 ' it back on, so a failed sketch does not leave it off for later tests.
                 Click("cmdCreateFirePerimeter")
                 Dim answers As New Dialogs()
                 answers.Answer("Fire Perimeter Attributes",
                     Sub(f)
                         size = Dialogs.Ctl(Of Label)(f, "lblPolySize").Text
                         Dialogs.Ctl(Of TextBox)(f, "txtLabel").Text = "Ridge fire"
                         Dialogs.Press(f, "cmdOk")
                     End Sub)
                 ' A square of 400 m a side on the grid: 16.01 ha on the ground, 39.6 acres, class C.
                 Try
                     Sketch(answers, Square(100, 100, 400))
                 Finally
                     AutoUpdateFireName(True)
                 End Try
                 Dim polygon = Rows(ws, "FirePolygon").Single()
                 Assert.Equal("Ridge fire", polygon.Value(polygon.Fields.FindField("Label")))
                 ' The arrays are compared item by item, in the order of the field names.
                 Assert.Equal({"Ridge", "42", "U1"}, {"Fire_Name", "Fire_Num", "Unit_ID"}.Select(Function(n) CStr(polygon.Value(polygon.Fields.FindField(n)))))
                 ' Class 3 is the class C that the note above gives for 39.6 acres.
                 Assert.Equal(3, CInt(polygon.Value(polygon.Fields.FindField("FireClass"))))
                 Assert.Contains("39.6", size)
                 ' The stored polygon is the grid square: 400 x 400 = 160000 m2, to three
                 ' decimals.
                 Assert.Equal(160000.0, CType(CType(polygon, IFeature).Shape, IArea).Area, 3)
                 Dim sector = Rows(ws, "PerimeterSector").Single()
                 Assert.Equal(polygon.OID, CInt(sector.Value(sector.Fields.FindField("PerimeterID"))))
                 ' The sector is the outline, 4 x 400 = 1600 m, tied to the polygon by
                 ' PerimeterID.
                 Assert.Equal(1600.0, CType(CType(sector, IFeature).Shape, IPolyline).Length, 6)
             End Sub)
    End Sub

    ''' <summary>
    ''' Cancelling the attribute form must leave neither a polygon nor its sector.
    ''' </summary>
    <Fact>
    Public Sub CancelledFirePolygonLeavesNoFeature()
        Edit(Sub(ws)
                 Click("cmdCreateFirePerimeter")
                 Sketch(New Dialogs().Answer("Fire Perimeter Attributes", Sub(f) Dialogs.Press(f, "cmdCancel")), Square(100, 100, 400))
                 Assert.Empty(Rows(ws, "FirePolygon"))
                 Assert.Empty(Rows(ws, "PerimeterSector"))
             End Sub)
    End Sub

    ''' <summary>
    ''' A 100-pixel square inside the 400-pixel perimeter becomes a hole: 160000 - 100 x 100 =
    ''' 150000 m2.
    ''' </summary>
    <Fact>
    Public Sub CreateIslandCutsAHoleAndAddsItsSector()
        Edit(Sub(ws)
                 AddPerimeter(Square(100, 100, 400))
                 Click("cmdCreateIsland")
                 ' No answer is queued, so Done is true at once and any form that opens is
                 ' recorded as unexpected, failing the sketch's check.
                 Sketch(New Dialogs(), Square(250, 250, 100))
                 Dim polygon = Rows(ws, "FirePolygon").Single()
                 Assert.Equal(150000.0, CType(CType(polygon, IFeature).Shape, IArea).Area, 3)
                 ' The island's sector is the one 4 x 100 = 400 m long; the other is the outer
                 ' 1600 m ring, two in all.
                 Dim island = Rows(ws, "PerimeterSector").Single(Function(s) CType(CType(s, IFeature).Shape, IPolyline).Length = 400)
                 Assert.Equal(polygon.OID, CInt(island.Value(island.Fields.FindField("PerimeterID"))))
                 Assert.Equal(2, Rows(ws, "PerimeterSector").Count)
             End Sub)
    End Sub

    ''' <summary>
    ''' The sketch spans x 450 to 550 and crosses the perimeter's east edge at 500, so it is
    ''' refused.
    ''' </summary>
    <Fact>
    Public Sub IslandNotInsideAPerimeterIsRefused()
        Edit(Sub(ws)
                 AddPerimeter(Square(100, 100, 400))
                 Click("cmdCreateIsland")
                 Dim answers = New Dialogs().Message("OK")
                 Sketch(answers, Square(450, 250, 100))
                 Assert.Contains("not completely inside a single perimeter", answers.Messages.Single())
                 ' After the refusal the area is still 160000 m2 and only the outer sector exists.
                 Assert.Equal(160000.0, CType(CType(Rows(ws, "FirePolygon").Single(), IFeature).Shape, IArea).Area, 3)
                 Assert.Single(Rows(ws, "PerimeterSector"))
             End Sub)
    End Sub

    <Fact>
    Public Sub FloatingAssignmentBreakWithItsText()
        Edit(Sub(ws)
                 AddBreak(New Drawing.Point(300, 200), "Division", "A/B", "30")
                 Dim brk = Rows(ws, "AssignmentBreak").Single()
                 ' Division is stored as break type 2, and the angle text 30 becomes the integer
                 ' 30.
                 Assert.Equal(2, CInt(brk.Value(brk.Fields.FindField("BreakType"))))
                 Assert.Equal(30, CInt(brk.Value(brk.Fields.FindField("Angle"))))
                 ' -1 is the PerimeterID written for a break placed off any perimeter.
                 Assert.Equal(-1, CInt(brk.Value(brk.Fields.FindField("PerimeterID"))))
                 Dim p As IPoint = CType(brk, IFeature).Shape
                 Assert.Equal(X0 + 300, p.X, 6)
                 ' The break's label is also written as an AnnoBreaks row.
                 Dim anno = Rows(ws, "AnnoBreaks").Single()
                 Assert.Equal("A/B", anno.Value(anno.Fields.FindField("TextString")))
             End Sub)
    End Sub

    ''' <summary>
    ''' Builds a perimeter with an island, a break tied to the perimeter on the island's corner and
    ''' a floating one inside the hole, then removes the island.
    ''' </summary>
    <Fact>
    Public Sub RemoveIslandFillsTheHoleAndDropsItsSectorAndBreaks()
        Edit(Sub(ws)
                 AddPerimeter(Square(100, 100, 400))
                 Click("cmdCreateIsland")
                 Sketch(New Dialogs(), Square(250, 250, 100))
                 ' This is the only polygon, so its OID is the perimeter the island was cut from.
                 Dim perimeterId = Rows(ws, "FirePolygon").Single().OID
                 ' A break of the perimeter on the island's corner (its filter at toolRemoveIsland.vb:393
                 ' names the sectors' shape field, SHAPE like the breaks'), and a floating one.
                 AddBreak(New Drawing.Point(250, 250), "Sector", "S", "0")
                 AddBreak(New Drawing.Point(260, 260), "Sector", "F", "0")
                 ' Object ID 1 is taken to be the S break, the first one stored in this incident's
                 ' class.
                 Dim onIsland As IFeature = CType(ws, IFeatureWorkspace).OpenFeatureClass("AssignmentBreak").GetFeature(1)
                 ' The break tool wrote -1 here; setting the perimeter's OID ties the break to
                 ' that perimeter, which is what the removal looks for.
                 onIsland.Value(onIsland.Fields.FindField("PerimeterID")) = perimeterId
                 onIsland.Store()
                 ' The removal sketch covers 230 to 370 on both axes and so encloses the island at
                 ' 250 to 350.
                 Click("toolRemoveIsland")
                 Sketch(New Dialogs(), Square(230, 230, 140))
                 ' The hole is filled again, the island's 400 m sector is gone and only the outer
                 ' 1600 m sector remains.
                 Assert.Equal(160000.0, CType(CType(Rows(ws, "FirePolygon").Single(), IFeature).Shape, IArea).Area, 3)
                 Assert.Equal(1600.0, CType(CType(Rows(ws, "PerimeterSector").Single(), IFeature).Shape, IPolyline).Length, 6)
                 ' S, which is tied to the perimeter, is deleted. F still holds -1 and is kept,
                 ' even though it lies inside the former hole.
                 Dim kept = Rows(ws, "AssignmentBreak").Single()
                 Assert.Equal("F", kept.Value(kept.Fields.FindField("Label")))
             End Sub)
    End Sub

    ''' <summary>
    ''' Places a point and a line, selects both with one drag, and sets zone, division and branch
    ''' with only the zone and division boxes ticked.
    ''' </summary>
    <Fact>
    Public Sub AssignToUnitWritesTheCheckedLevelsOnTheSelection()
        Edit(Sub(ws)
                 AddFirePoint(New Drawing.Point(100, 200))
                 AddFireline({New Drawing.Point(150, 150), New Drawing.Point(250, 150)})
                 ' The drag runs from (50, 100) to (350, 300), enclosing the point at (100, 200)
                 ' and the line along y 150.
                 SelectIn(New Drawing.Rectangle(50, 100, 300, 200))
                 Dim answers As New Dialogs()
                 answers.Answer("Assign to Units",
                     Sub(f)
                         Tick(f, "chkZone")
                         Dialogs.Ctl(Of TextBox)(f, "txtZone").Text = "North"
                         Tick(f, "chkDivision")
                         Choose(f, "cmbDivision", "B")
                         ' The branch is chosen but its box is left unticked, so BranchID must
                         ' stay 0 below.
                         Choose(f, "cmbBranch", "II")

                         Dialogs.Press(f, "cmdOK")
                     End Sub)
                 Click("cmdAssignToUnit", answers)

                 For Each feature In {Rows(ws, "Firepoint").Single(), Rows(ws, "Fireline").Single()}
                     Assert.Equal("North", feature.Value(feature.Fields.FindField("ZoneID")))
                     ' Division B is stored as 2.
                     Assert.Equal(2, CInt(feature.Value(feature.Fields.FindField("DivisionID"))))
                     Assert.Equal(0, CInt(feature.Value(feature.Fields.FindField("BranchID"))))
                 Next
             End Sub)
    End Sub

    ''' <summary>
    ''' Two lines, one labelled L1 and one with no label, are selected together, and only the type
    ''' is changed.
    ''' </summary>
    <Fact>
    Public Sub ChangeFirelineAttributesWritesOnlyTheTickedFields()
        Edit(Sub(ws)
                 Click("cmdCreateFireLine")
                 ' This line gets the label L1; the one from AddFireline gets none.
                 Sketch(New Dialogs().Answer("Create Fireline",
                     Sub(f)
                         Dialogs.Ctl(Of TextBox)(f, "txtLabel").Text = "L1"
                         Dialogs.Press(f, "cmdOK")
                     End Sub), {New Drawing.Point(150, 150), New Drawing.Point(250, 150)})
                 AddFireline({New Drawing.Point(150, 250), New Drawing.Point(250, 250)})
                 ' The drag from (100, 100) to (300, 300) encloses both lines, at y 150 and y 250.
                 SelectIn(New Drawing.Rectangle(100, 100, 200, 200))
                 Dim answers As New Dialogs()
                 answers.Answer("Change FireLine Attributes",
                     Sub(f)
                         ' Unticking label, width and units leaves those fields as they were on
                         ' each line.
                         Tick(f, "chkLabel", False)
                         Tick(f, "chkWidth", False)
                         Tick(f, "chkUnits", False)
                         Choose(f, "cmbType", "Proposed Hand Line")
                         Dialogs.Press(f, "cmdOK")
                     End Sub)
                 Click("cmdChangeFireLineAttributes", answers)
                 Dim lines = Rows(ws, "Fireline")
                 ' Proposed Hand Line is stored as 5 on both lines.
                 Assert.All(lines, Sub(l) Assert.Equal(5, CInt(l.Value(l.Fields.FindField("FLType")))))
                 ' A null label reads as DBNull and becomes an empty string here; each line keeps
                 ' its own label rather than sharing one.
                 Assert.Equal({"L1", ""}, lines.Select(Function(l) CStr(If(IsDBNull(l.Value(l.Fields.FindField("Label"))), "", l.Value(l.Fields.FindField("Label"))))).ToArray())
             End Sub)
    End Sub

    ''' <summary>
    ''' A Spot Fire point has its name and angle changed, and its label and type must keep their
    ''' first values.
    ''' </summary>
    <Fact>
    Public Sub ChangeFirePointAttributesKeepsWhatIsNotChanged()
        Edit(Sub(ws)
                 Click("cmdAddFirePoint")
                 Sketch(New Dialogs().Answer("Fire Point Attributes",
                     Sub(f)
                         Choose(f, "cmbSubType", "Spot Fire")
                         Dialogs.Ctl(Of TextBox)(f, "TextBox1_PointName").Text = "S1"
                         Dialogs.Ctl(Of TextBox)(f, "TextBox0_PointLabel").Text = "Spot 1"
                         Dialogs.Press(f, "cmdOK")
                     End Sub), {New Drawing.Point(100, 200)})
                 SelectAt(New Drawing.Point(100, 200))
                 Dim answers As New Dialogs()
                 answers.Answer("Change FirePoint Attributes",
                     Sub(f)
                         ' Only the name and angle boxes are overwritten; the rest keep what the
                         ' form opened with.
                         Dialogs.Ctl(Of TextBox)(f, "TextBox1_PointName").Text = "S2"
                         Dialogs.Ctl(Of TextBox)(f, "TextBox2_PointAngle").Text = "90"
                         Dialogs.Press(f, "cmdOK")
                     End Sub)
                 Click("cmdChangeFirePointAttributes", answers)
                 Dim fp = Rows(ws, "Firepoint").Single()
                 Assert.Equal("S2", fp.Value(fp.Fields.FindField("PointName")))
                 Assert.Equal(90, CInt(fp.Value(fp.Fields.FindField("PointAngle"))))
                 Assert.Equal("Spot 1", fp.Value(fp.Fields.FindField("Label")))
                 ' 1 is the Spot Fire code, left as it was stored.
                 Assert.Equal(1, CInt(fp.Value(fp.Fields.FindField("PTType"))))
             End Sub)
    End Sub

    ''' <summary>
    ''' Creates a perimeter labelled Ridge fire, selects it with a click inside, and edits its label
    ''' and unit through the same attribute form.
    ''' </summary>
    <Fact>
    Public Sub ChangePerimeterAttributesFromTheSelectedPolygon()
        Edit(Sub(ws)
                 Click("cmdCreateFirePerimeter")
                 Sketch(New Dialogs().Answer("Fire Perimeter Attributes",
                     Sub(f)
                         Dialogs.Ctl(Of TextBox)(f, "txtLabel").Text = "Ridge fire"
                         Dialogs.Press(f, "cmdOk")
                     End Sub), Square(100, 100, 400))
                 ' Pixel (300, 300) lies inside the square, which runs from 100 to 500.
                 SelectAt(New Drawing.Point(300, 300))
                 Dim shown As String = Nothing
                 Dim answers As New Dialogs()
                 answers.Answer("Fire Perimeter Attributes",
                     Sub(f)
                         ' Read before it is overwritten: the form opens filled from the selected
                         ' polygon.
                         shown = Dialogs.Ctl(Of TextBox)(f, "txtLabel").Text
                         Dialogs.Ctl(Of TextBox)(f, "txtLabel").Text = "Ridge fire east"
                         Dialogs.Ctl(Of TextBox)(f, "txtUnitID").Text = "ENG-3"
                         Dialogs.Press(f, "cmdOk")
                     End Sub)
                 Click("cmdChangePerimAttributes", answers)
                 Assert.Equal("Ridge fire", shown)
                 Dim polygon = Rows(ws, "FirePolygon").Single()
                 Assert.Equal("Ridge fire east", polygon.Value(polygon.Fields.FindField("Label")))
                 Assert.Equal("ENG-3", polygon.Value(polygon.Fields.FindField("UnitID")))
                 ' The outline was not touched, so the area and therefore the class are unchanged.
                 Assert.Equal(3, CInt(polygon.Value(polygon.Fields.FindField("FireClass"))))
             End Sub)
    End Sub

    ' ---------------------------------------------------------------- helpers

    ''' <summary>
    ''' Makes an incident (alone in the map), starts editing it with Edit Incident, shows the test's area in the data

    ''' view, runs the job on the incident's workspace and stops editing, saving.
    ''' </summary>
    Private Shared Sub Edit(ByVal job As Action(Of IFeatureWorkspace))
        ' Passing X0 and Y1 places the view so that the class's pixel-to-map rule holds.
        Dim ws As IFeatureWorkspace = EditNewIncident(X0, Y1)
        Try
            job(ws)
        Finally
            ' This is in Finally so that a failed assertion still stops the session with saving
            ' and clears the tool, and the next test starts with neither.
            App.Editor.StopEditing(True)
            App.CurrentTool = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Draws with the current tool as a mouse does: a left click at each pixel, then a
    ''' double-click on the last one; answers the dialogs that open.
    ''' </summary>
    Private Shared Sub Sketch(ByVal dialogs As Dialogs, ByVal pixels As IEnumerable(Of Drawing.Point))
        Using dialogs
            ' The tool behind the command that Click made current.
            Dim tool = CType(App.CurrentTool, CommandItem).Tool
            Dim last As Drawing.Point
            For Each p In pixels
                ' Button 1 is the left button, shift 0 means no key is held, and the coordinates
                ' are view pixels.
                tool.OnMouseDown(1, 0, p.X, p.Y)
                tool.OnMouseUp(1, 0, p.X, p.Y)
                last = p
            Next
            ' A single click is a complete point sketch. Lines and polygons end only on a
            ' double-click at the last vertex, sent between a down and an up as a mouse sends it.
            If pixels.Count > 1 Then
                tool.OnMouseDown(1, 0, last.X, last.Y)
                tool.OnDblClick()
                tool.OnMouseUp(1, 0, last.X, last.Y)
            End If
            ' Runs messages still queued, such as a posted answer or a closing form, before the
            ' checks.
            Application.DoEvents()
            If dialogs IsNot Nothing Then
                ' Unexpected is checked before Done, so a stray error box shows its title and text
                ' in the failure.
                Assert.True(dialogs.Unexpected.Count = 0, String.Join(vbLf, dialogs.Unexpected))
                ' Fails when the form for a queued answer never opened.
                Assert.True(dialogs.Done, "not every dialog opened")

            End If
        End Using
    End Sub

    ''' <summary>Places a fire point of the default type with Create FirePoint's sketch.</summary>
    Private Shared Sub AddFirePoint(ByVal pixel As Drawing.Point)
        Click("cmdAddFirePoint")
        ' Pressing OK alone keeps every default of the attribute form.
        Sketch(New Dialogs().Answer("Fire Point Attributes", Sub(f) Dialogs.Press(f, "cmdOK")), {pixel})
    End Sub

    ''' <summary>Clicks the host's Select Features tool on the pixel.</summary>
    Private Shared Sub SelectAt(ByVal pixel As Drawing.Point)
        ' HostCommandBars.Find returns the host's Select Features command by its ID; a click with
        ' no move selects at that pixel.
        App.CurrentTool = App.MxDocument.HostCommandBars.Find(SelectFeaturesTool.ID)
        Dim tool = CType(App.CurrentTool, CommandItem).Tool
        tool.OnMouseDown(1, 0, pixel.X, pixel.Y)
        tool.OnMouseUp(1, 0, pixel.X, pixel.Y)
    End Sub

    ''' <summary>Picks the item of the form's combo box shown with this text.</summary>
    Private Shared Sub Choose(ByVal f As Form, ByVal combo As String, ByVal text As String)
        Dim box = Dialogs.Ctl(Of ComboBox)(f, combo)
        ' FindStringExact returns -1 for text that is not offered, which clears the box; the
        ' assert then names the text and the box.
        box.SelectedIndex = box.FindStringExact(text)
        Assert.True(box.SelectedIndex >= 0, text & " is not offered in " & combo)
    End Sub

    ''' <summary>Turns Update Fire Names' auto-update on or off through its dialog.</summary>
    Private Shared Sub AutoUpdateFireName(ByVal value As Boolean)
        ' The answer sets chkAutoUpdate to value and confirms with btnOk.
        Click("cmdUpdateFireName", New Dialogs().Answer("Update Fire Name and Number", Sub(f) Toggle(f, "chkAutoUpdate", value, "btnOk")))
    End Sub

    ''' <summary>The corners of a square of view pixels, from its upper left corner.</summary>
    Private Shared Function Square(ByVal left As Integer, ByVal top As Integer, ByVal side As Integer) As Drawing.Point()
        ' Corners run clockwise on screen: upper left, upper right, lower right, lower left.
        ' Square(100, 100, 400) gives (100, 100), (500, 100), (500, 500), (100, 500), a 400 m
        ' square on the map.
        Return {New Drawing.Point(left, top), New Drawing.Point(left + side, top), New Drawing.Point(left + side, top + side), New Drawing.Point(left, top + side)}
    End Function

    ''' <summary>Draws a fire polygon with Create Fire Polygon's sketch.</summary>
    Private Shared Sub AddPerimeter(ByVal pixels As Drawing.Point())
        Click("cmdCreateFirePerimeter")
        ' The button on the perimeter form is named cmdOk, not cmdOK.
        Sketch(New Dialogs().Answer("Fire Perimeter Attributes", Sub(f) Dialogs.Press(f, "cmdOk")), pixels)
    End Sub

    ''' <summary>Places an assignment break with the Floating Assignment Break Tool's sketch.</summary>
    Private Shared Sub AddBreak(ByVal pixel As Drawing.Point, ByVal type As String, ByVal label As String, ByVal angle As String)
        Click("cmdAddAssignmentBreak")
        Sketch(New Dialogs().Answer("Assignment Break",
            Sub(f)
                ' The break type is picked by its shown text, such as Division or Sector.
                Choose(f, "cmbAssignmentBreak", type)
                Dialogs.Ctl(Of TextBox)(f, "txtLabel").Text = label
                Dialogs.Ctl(Of TextBox)(f, "txtAngle").Text = angle
                Dialogs.Press(f, "cmdOK")
            End Sub), {pixel})
    End Sub

    ''' <summary>Draws a fireline of the default type with Create Fireline's sketch.</summary>
    Private Shared Sub AddFireline(ByVal pixels As Drawing.Point())
        Click("cmdCreateFireLine")
        ' OK alone keeps the default type, which the Create Fireline test shows to be Completed
        ' Dozer Line.
        Sketch(New Dialogs().Answer("Create Fireline", Sub(f) Dialogs.Press(f, "cmdOK")), pixels)
    End Sub

    ''' <summary>Drags the host's Select Features tool over the rectangle of pixels.</summary>
    Private Shared Sub SelectIn(ByVal r As Drawing.Rectangle)
        App.CurrentTool = App.MxDocument.HostCommandBars.Find(SelectFeaturesTool.ID)
        Dim tool = CType(App.CurrentTool, CommandItem).Tool
        ' Down at the top-left corner, then a move and an up at the bottom-right corner; Right and
        ' Bottom are Left + Width and Top + Height, so Rectangle(50, 100, 300, 200) ends at (350,
        ' 300).
        tool.OnMouseDown(1, 0, r.Left, r.Top)
        tool.OnMouseMove(1, 0, r.Right, r.Bottom)
        tool.OnMouseUp(1, 0, r.Right, r.Bottom)
    End Sub

    ''' <summary>
    ''' Ticks (or clears) the form's check box through its CheckState, as a click does (Mono's Checked setter
    ''' raises no CheckStateChanged, which the forms listen to).
    ''' </summary>
    Private Shared Sub Tick(ByVal f As Form, ByVal box As String, Optional ByVal ticked As Boolean = True)
        ' Clears the box when ticked is False.
        Dialogs.Ctl(Of CheckBox)(f, box).CheckState = If(ticked, CheckState.Checked, CheckState.Unchecked)
    End Sub

End Class
