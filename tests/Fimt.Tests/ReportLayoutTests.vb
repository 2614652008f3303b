Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The report, layout and coordinate jobs, run from the host's toolbar on an incident in UTM zone
''' 13N whose features are stored through the geodatabase in an edit session started as the host's
''' Editor menu does.
''' </summary>
Public Class ReportLayoutTests

    ' A 1000 m square fire west of zone 13's central meridian (105 W), near 40 N.
    Private Const X0 As Double = 499000, Y0 As Double = 4427000

    <Fact>
    Public Sub PerimeterReportTotalsTheSectorsAndTheFireArea()
        ' The incident's fire is a 1000 m square whose two sectors each run along two of its
        ' sides. Division B therefore totals half of the complete perimeter: 6,564.3 is half of
        ' 13,128.6 feet.
        Using fire As New Incident()
            ' Any form that opened while the features were stored means the setup itself went
            ' wrong.
            Assert.Empty(fire.Unexpected)
            Dim text = Report("cmdPerimeterReport")
            Assert.StartsWith("FIRE PERIMETER REPORT: Ridge (U142)", text)
            Assert.Contains("Division:B -- Totals" & vbCrLf & "                   Feet:       6,564.3", text)
            Assert.Contains("Complete Perimeter: -- Totals" & vbCrLf & "                   Feet:       13,128.6", text)
            Assert.Contains("Total Area (Hectares) for all perimeters = 100.08", text)
            Assert.Contains("Total Area (Acres) for all perimeters = 247.36", text)
        End Using
    End Sub

    <Fact>
    Public Sub FirelineReportSumsEachLineTypeAndIsCopiedAndSaved()
        Using fire As New Incident()
            Dim text As String = Nothing, copied As String = Nothing, proposed As String = Nothing
            Dim folder = IO.Path.GetDirectoryName(fire.Path)
            ' The report form copies its text and then saves it. The Save As dialog is found by
            ' its combo box whose text ends in .txt, which holds the proposed name, and that name
            ' is redirected into the incident's folder.
            Click("cmdFirelineReport", New Dialogs().Answer("frmReport",
                Sub(f)
                    text = Dialogs.Ctl(Of TextBox)(f, "txtReport").Text
                    Dialogs.Press(f, "cmdCopy")
                    copied = Clipboard.GetText()
                    Dialogs.Press(f, "cmdSave")
                    Dialogs.Press(f, "cmdOK")
                End Sub).Answer("Save As",
                Sub(f)
                    Dim name = Dialogs.AllControls(f).OfType(Of ComboBox)().First(Function(c) c.Text.EndsWith(".txt"))
                    proposed = name.Text
                    name.Text = IO.Path.Combine(folder, proposed)
                    Dialogs.AllControls(f).OfType(Of Button)().First(Function(b) b.Text = "Save").PerformClick()
                End Sub))
            ' Neither fireline has a branch, division or sector, so each shows Unassigned, with Z1
            ' as the zone.
            Assert.Contains("Zone:Z1    Branch:Unassigned    Division:Unassigned    Sector:Unassigned", text)
            ' The dozer line is the 500 m type-1 line and the hand line is the 800 m type-2 line,
            ' each summed on its own.
            Assert.Contains("Completed Dozer Line" & vbCrLf & "1,641.1 feet" & vbCrLf & "500.2 meters", text)
            Assert.Contains("Completed Hand Line" & vbCrLf & "2,625.7 feet" & vbCrLf & "800.32 meters", text)
            Assert.Equal(text, copied)
            ' The proposed name is an eight-digit date, a four-digit time, the incident name, and
            ' the unit and number run together.
            Assert.Matches("^\d{8}_\d{4}_Ridge_U142_FirelineReport\.txt$", proposed)
            Assert.Equal(text, IO.File.ReadAllText(IO.Path.Combine(folder, proposed)))
            ' One fireline left, assigned: its row is named after its own assignment.
            Dim lines = Layer("Fireline").FeatureClass
            ' The second fireline is deleted so that one row is left. The codes of the remaining
            ' line show as names: BranchID 2 as II, DivisionID 1 as A and SectorID 2 as Sector 2.
            App.Editor.StartOperation()
            lines.GetFeature(2).Delete()
            Dim line = lines.GetFeature(1)
            line.Value(lines.FindField("ZoneID")) = "East"
            line.Value(lines.FindField("BranchID")) = 2
            line.Value(lines.FindField("DivisionID")) = 1
            line.Value(lines.FindField("SectorID")) = 2
            line.Store()
            App.Editor.StopOperation("Assign")
            Assert.Contains("Zone:East    Branch:II    Division:A    Sector:Sector 2", Report("cmdFirelineReport"))
        End Using
    End Sub

    <Fact>
    Public Sub ChangeReportShowsTheGrowthBetweenTwoSnapshots()
        Using fire As New Incident()
            ' The first snapshot holds the one square. A second, equal square 2000 m east is then
            ' added, so the later snapshot's area doubles: 2 × 247.36 ≈ 494.71 acres and 2 ×
            ' 100.08 = 200.16 ha.
            CopyToHistory(New Date(2024, 8, 3, 9, 5, 0))
            fire.Add("FirePolygon", Shape(True, XY(X0 + 2000, Y0), XY(X0 + 2000, Y0 + 1000), XY(X0 + 3000, Y0 + 1000), XY(X0 + 3000, Y0)))
            CopyToHistory(New Date(2024, 8, 4, 14, 0, 0))
            Dim text As String = Nothing
            ' The Yes answer comes first in the queue, ahead of the report form.
            Dim answers = New Dialogs().Message("Yes").Answer("frmReport",
                Sub(f)
                    text = Dialogs.Ctl(Of TextBox)(f, "txtReport").Text
                    Dialogs.Press(f, "cmdOK")
                End Sub)
            Click("cmdChangeReport", answers)
            Assert.StartsWith("PERIMETER CHANGE REPORT: Ridge (U142)", text)
            ' The first row has no earlier snapshot to compare with, so its change columns read
            ' NA. The second row's last columns repeat the first snapshot's acres and hectares.
            Assert.EndsWith(vbCrLf & " 08/03/2024  0905     247.36     100.08            NA               NA" &
                            vbCrLf & " 08/04/2024  1400     494.71     200.16        247.36           100.08", text)
        End Using
    End Sub

    <Fact>
    Public Sub OwnershipReportSharesTheFireAreaByOwner()
        Using fire As New Incident()
            Dim map As IMap = App.MxDocument.FocusMap
            ' The owner layer is a shapefile, and the output is a new class inside the incident
            ' geodatabase.
            Dim owners = AddOwnership(IO.Path.GetDirectoryName(fire.Path), True)
            Dim text As String = Nothing
            Try
                text = OwnershipReport("Owner", fire.Path & "/OwnersClip", True)
            Finally
                ' The owner layer is taken out even if the report fails, so later tests do not
                ' find a second Ownership layer.
                map.DeleteLayer(owners)
            End Try
            ' The clipped ownership is added to the map as asked.
            Dim clipped = Enumerable.Range(0, map.LayerCount).Select(Function(i) map.Layer(i)).Single(Function(l) l.Name = "OwnersClip")
            map.DeleteLayer(clipped)
            ' The clip keeps one feature per owner within the fire.
            Assert.Equal(2, CType(clipped, IFeatureLayer).FeatureClass.FeatureCount(Nothing))
            ' A quarter of the fire is BLM's: shares of the clipped areas scaled to the perimeter's acres.
            Assert.StartsWith("FIRE OWNERSHIP REPORT: Ridge (U142)", text)
            Dim nl = vbNewLine
            ' The western owner holds 250 of the square's 1000 m width, which is 25 %. That gives
            ' 0.25 × 247.36 = 61.84 acres and 0.25 × 100.08 = 25.020 ha, and the rest is 75 % =
            ' 185.52 acres.
            Assert.Contains("OWNERSHIP CODE = BLM" & nl & nl & "     ACRES = 61.84" & nl & "     HECTARES = 25.020" & nl & "     Percent Total = 25.00", text)
            Assert.Contains("OWNERSHIP CODE = USFS" & nl & nl & "     ACRES = 185.52" & nl & "     HECTARES = 75.060" & nl & "     Percent Total = 75.00", text)
            Assert.Contains("AREA TOTALS" & nl & nl & "     ACRES = 247.36", text)
            Assert.Contains("Executing: Statistics", text)
        End Using
    End Sub

    <Fact>
    Public Sub OwnershipReportToAShapefileCutsTheLongFieldNames()
        Using fire As New Incident()
            Dim map As IMap = App.MxDocument.FocusMap
            Dim folder = IO.Path.GetDirectoryName(fire.Path)
            ' Both field names are longer than the shapefile limit of 10 characters.
            Dim owners = AddOwnership(folder, False, "OwnerAgency", "OwnerAgencyName")
            Dim text As String = Nothing
            Try
                text = OwnershipReport("OwnerAgency", folder & "/owners.shp")
            Finally
                map.DeleteLayer(owners)
            End Try
            ' Cut to 10 characters, the second made unique; the report finds the owner by the cut name.
            Using shp = NetTopologySuite.IO.Esri.Shapefile.OpenRead(IO.Path.Combine(folder, "owners.shp"))
                ' Both names cut to OwnerAgenc, so the second becomes OwnerAge_1. ClipAc and
                ' ClipHa are the area fields that the report adds.
                Assert.Equal({"OwnerAgenc", "OwnerAge_1", "ClipAc", "ClipHa"}, shp.Fields.Select(Function(f) f.Name))
            End Using
            Assert.Contains("OWNERSHIP CODE = BLM" & vbNewLine & vbNewLine & "     ACRES = 61.84", text)
        End Using
    End Sub

    ''' <summary>
    ''' Runs Ownership Report on the Ownership layer, summed by the field, into the output class
    ''' (added to the map when asked); returns the report's text.
    ''' </summary>
    Private Shared Function OwnershipReport(ByVal field As String, ByVal output As String, Optional ByVal addToMap As Boolean = False) As String
        ' Browse opens the new-feature-class dialog, which Fill answers with the output. The
        ' report form's text is kept before OK closes it.
        Dim text As String = Nothing
        Dim answers = New Dialogs().Answer("Ownership Report",
            Sub(f)
                Dialogs.Ctl(Of ComboBox)(f, "cmbLayer").SelectedItem = "Ownership"
                Dialogs.Ctl(Of ComboBox)(f, "cmbField").SelectedItem = field
                Dialogs.Ctl(Of CheckBox)(f, "chkAddToMap").Checked = addToMap
                Dialogs.Press(f, "cmdBrowse")
                Dialogs.Press(f, "cmdOK")
            End Sub).Answer("Create a new feature class...", Sub(f) Fill(f, output)).Answer("frmReport",
            Sub(f)
                text = Dialogs.Ctl(Of TextBox)(f, "txtReport").Text
                Dialogs.Press(f, "cmdOK")
            End Sub)
        Click("cmdOwnershipReport", answers)
        Return text
    End Function

    ''' <summary>
    ''' Ownership data in its own folder, added with File > Add Data: a shapefile, or a class of a
    ''' personal geodatabase (whose field names are not cut). BLM owns the land west of 250 m into the
    ''' fire, USFS the rest, each well beyond the fire; the owner is in each field named (Owner by
    ''' default). Returns the added layer.
    ''' </summary>
    Private Shared Function AddOwnership(ByVal folder As String, ByVal shapefile As Boolean, ParamArray names() As String) As ILayer
        ' With no names given, the owner is written to a single field named Owner.
        If names.Length = 0 Then names = {"Owner"}
        Dim factory As IWorkspaceFactory = If(shapefile, CType(New ShapefileWorkspaceFactory(), IWorkspaceFactory), New AccessWorkspaceFactory())
        ' A shapefile workspace is a folder named owners, while a personal geodatabase is the file
        ' owners.mdb.
        Dim wsName = If(shapefile, "owners", "owners.mdb")
        factory.Create(folder, wsName, Nothing, 0)
        Dim ws = factory.OpenFromFile(IO.Path.Combine(folder, wsName), 0)
        ' Both owner polygons are stored in UTM zone 13N (26913), the incident's own projection in
        ' these tests.
        Dim utm13 As ISpatialReference = New SpatialReferenceEnvironment().CreateProjectedCoordinateSystem(26913)
        Dim fields As IFieldsEdit = New FieldsClass()
        Dim oid As IFieldEdit = New FieldClass()
        oid.Name = "FID"
        oid.Type = esriFieldType.esriFieldTypeOID
        fields.AddField(oid)
        Dim def As IGeometryDefEdit = New GeometryDefClass()
        def.GeometryType = esriGeometryType.esriGeometryPolygon
        def.SpatialReference = utm13
        Dim shapeField As IFieldEdit = New FieldClass()
        shapeField.Name = "SHAPE"
        shapeField.Type = esriFieldType.esriFieldTypeGeometry
        shapeField.GeometryDef = def
        fields.AddField(shapeField)
        For Each name In names
            Dim owner As IFieldEdit = New FieldClass()
            owner.Name = name
            owner.Type = esriFieldType.esriFieldTypeString
            fields.AddField(owner)
        Next
        ' CreateFeatureClass is called late-bound on the workspace object, and the same call
        ' serves both workspace kinds.
        Dim fc As IFeatureClass = CObj(ws).CreateFeatureClass("Ownership", fields, Nothing, Nothing, esriFeatureType.esriFTSimple, "SHAPE", "")
        ' The western piece spans X0 − 1000 to X0 + 250 and the eastern piece X0 + 250 to X0 +
        ' 2000. Both span Y0 − 1000 to Y0 + 2000, so together they cover the whole fire square and
        ' split it at 250 m.
        For Each part In {New With {.Name = "BLM", .West = X0 - 1000, .East = X0 + 250}, New With {.Name = "USFS", .West = X0 + 250, .East = X0 + 2000}}
            Dim f = fc.CreateFeature()
            Dim square = Shape(True, XY(part.West, Y0 - 1000), XY(part.West, Y0 + 2000), XY(part.East, Y0 + 2000), XY(part.East, Y0 - 1000))
            square.SpatialReference = utm13
            f.Shape = square
            For Each name In names
                f.Value(fc.FindField(name)) = part.Name
            Next
            f.Store()
        Next
        ' The path to add is the class inside the workspace: Ownership.shp in the folder, or the
        ' Ownership class in the .mdb.
        Dim path = IO.Path.Combine(folder, wsName, If(shapefile, "Ownership.shp", "Ownership"))
        Menu("File", "Add Data...", New Dialogs().Answer("Add Data", Sub(f) Fill(f, path)))
        ' The Add Data answer must have produced exactly one layer named Ownership.
        Return Layers().Single(Function(l) l.Name = "Ownership")
    End Function

    <Fact>
    Public Sub FirePointTableIsRefilledWithEachPointsCoordinates()
        Using fire As New Incident()
            Dim answers As Dialogs = Nothing
            ' The command runs twice, and only the second run's message is kept.
            For run = 1 To 2
                answers = New Dialogs().Message("OK")
                Click("cmdFirePointTable", answers)
            Next
            Assert.Equal("Fire Point Table: 2 Points added to the FirePointCoordTable", answers.Messages.Single())
            Dim table = CType(fire.Workspace, IFeatureWorkspace).OpenTable("FirePointCoordTable")
            Dim rows As New List(Of IRow)
            Dim cursor = table.Search(Nothing, False)
            Dim row = cursor.NextRow()
            While row IsNot Nothing
                rows.Add(row)
                row = cursor.NextRow()
            End While
            Dim camp = rows.Single(Function(r) CStr(r.Value(r.Fields.FindField("PntName"))) = "Camp")
            Dim text = Function(name As String) CStr(camp.Value(camp.Fields.FindField(name)))
            ' The second run replaced the first run's rows.
            Assert.Equal(2, rows.Count)
            ' 500 m west of zone 13's central meridian (105 W) and 257 m south of 40 N.
            Assert.Equal("Camp", text("PntType"))
            ' The camp lies at X0 + 500, Y0 + 500, that is 499500, 4427500, so its grid digits
            ' read 99500 27500.
            Assert.Equal(499500.0, CDbl(camp.Value(camp.Fields.FindField("XCoord"))))
            Assert.Equal(-105.00586, CDbl(camp.Value(camp.Fields.FindField("DDX"))))
            Assert.Equal(39.99768, CDbl(camp.Value(camp.Fields.FindField("DDY"))))
            Assert.Equal("39° 59.861'N", text("DMY"))
            Assert.Equal("105° 0' 21.09""W", text("DMSX"))
            Assert.Equal("13S DE 99500 27500", text("USNG"))
            ' MGRS in the old lettering, whose row letters in odd zones start at L.
            Assert.Equal("13S DQ 99500 27500", text("MGRS"))
        End Using
    End Sub

    <Theory>
    <InlineData("toolAddDateTimeToLayout", "^\d{8} \d\d:\d\d$")>
    <InlineData("toolAddUserToLayout", "^J\. Smith$")>
    <InlineData("toolAddDatum", "^D_North_American_1983$")>
    <InlineData("toolAddESRIProjName", "^NAD_1983_UTM_Zone_13N$")>
    <InlineData("toolAddProjParam", "^Map Coordinate System\r\nType: Transverse_Mercator\r\nDatum: D_North_American_1983\r\n(.*\r\n)*Central Meridian: -105\r\n(.*\r\n)*Scale Factor: 0\.9996\r\nFalse Easting: 500000\r\nFalse Northing: 0$")>
    <InlineData("toolAddRelativeScale", "^1:24,000$")>
    Public Sub LayoutTextToolPlacesItsTextWhereClicked(ByVal tool As String, ByVal pattern As String)
        ' MapScale is set to 24000 so that the relative-scale tool shows 1:24,000. The page layout
        ' is made the active view because these tools are enabled only there.
        Using New Incident()
            Dim doc = App.MxDocument
            doc.FocusMap.MapScale = 24000
            doc.ActiveView = CType(doc.PageLayout, IActiveView)
            Try
                Dim text = ClickLayout(tool, 200, 150)
                Assert.Matches(pattern, text.Text)
            Finally
                ' The data view is restored whatever happens, since other tests assume it is
                ' active.
                doc.ActiveView = CType(doc.FocusMap, IActiveView)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NorthArrowIsPlacedWithTheRoseAndTheDeclination()
        Using New Incident()
            Dim doc = App.MxDocument
            doc.ActiveView = CType(doc.PageLayout, IActiveView)
            Try
                Dim page = CType(doc.PageLayout, IGraphicsContainer)
                Dim before = Elements(page)
                ' The tool is executed and clicked directly rather than through ClickLayout,
                ' because it adds several elements instead of one text.
                Dim item = Session.Item("toolAddNorthArrow")
                item.Execute()
                item.Tool.OnMouseDown(1, 0, 300, 200)
                Dim added = Elements(page).Except(before).ToList()
                ' Every added element is removed again at once, so the page is clean for later
                ' tests.
                added.ForEach(Sub(e) page.DeleteElement(e))
                Dim at = App.ToMapPoint(300, 200)
                ' The rose and the arrow, turned by the declination, centred on the click.
                Dim group = added.OfType(Of IGroupElement)().Single()
                Assert.IsAssignableFrom(Of IPictureElement)(group.Element(0))
                Dim frame = CType(group.Element(1), IMapSurroundFrame)
                Dim arrow = CType(frame.MapSurround, INorthArrow)
                ' The declination of 9.5 entered at creation turns the arrow to 360 − 9.5 = 350.5.
                Assert.Equal(350.5, arrow.CalibrationAngle)
                Assert.Equal(65.0, arrow.Size)
                Dim box = CType(frame, IElement).Geometry.Envelope
                ' The arrow frame's centre, not its corner, must fall on the clicked point, to 6
                ' decimals.
                Assert.Equal(at.X, box.XMin + box.Width / 2, 6)
                Assert.Equal(at.Y, box.YMin + box.Height / 2, 6)
                Assert.Equal("Declination = 9.5", added.OfType(Of ITextElement)().Single().Text)
            Finally
                doc.ActiveView = CType(doc.FocusMap, IActiveView)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub FirePointTableIsPlacedOnThePageAsText()
        Using New Incident()
            Dim doc = App.MxDocument
            doc.ActiveView = CType(doc.PageLayout, IActiveView)
            Try
                Dim table As ITextElement = Nothing
                ' The Using block disposes the answers after the click, and Done checks that the
                ' dialog was actually answered.
                Using answers = New Dialogs().Answer("Add Firepoint Table",
                    Sub(f)
                        Dialogs.Ctl(Of CheckBox)(f, "chkName").Checked = True
                        Dim coords = Dialogs.Ctl(Of ListBox)(f, "lstCoord")
                        ' Two coordinate formats are chosen from the list by position.
                        coords.SetSelected(2, True)
                        coords.SetSelected(4, True)
                        Dialogs.Press(f, "cmdOK")
                    End Sub)
                    table = ClickLayout("toolAddFirepointTab", 100, 100)
                    Assert.True(answers.Done)
                End Using
                ' Sorted by type; numbers right-aligned, text left-aligned, in columns two spaces apart.
                Assert.Equal(
                    "TYPE       LABEL  NAME  LON_DD      LAT_DD    LON_DMS        LAT_DMS       USNG" & vbCrLf &
                    "Spot Fire         Spot  -105.00937  40.00039  105 00 33.7 W  40 00 01.4 N  13T DE 99200 27800" & vbCrLf &
                    "Camp              Camp  -105.00586  39.99768  105 00 21.1 W  39 59 51.7 N  13S DE 99500 27500" & vbCrLf, table.Text)
            Finally
                doc.ActiveView = CType(doc.FocusMap, IActiveView)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub GetLatLonShowsTheClickedPlaceInEachFormatAndDatum()
        Using New Incident()
            Dim doc = App.MxDocument
            Assert.Same(doc.FocusMap, doc.ActiveView)
            ' Pan the map so that the view's pixel (100, 100) shows the point of the camp.
            Dim view = CType(CType(doc.FocusMap, IActiveView).ScreenDisplay.DisplayTransformation, ESRI.ArcGIS.Display.DisplayTransformation)
            Dim under = App.ToMapPoint(100, 100)
            ' The bounds are shifted by the gap between the point now under pixel (100, 100) and
            ' the camp at X0 + 500, Y0 + 500, so that pixel then shows the camp.
            view.BoundsXMin += X0 + 500 - under.X : view.BoundsXMax += X0 + 500 - under.X
            view.BoundsYMin += Y0 + 500 - under.Y : view.BoundsYMax += Y0 + 500 - under.Y
            Dim item = Session.Item("toolGetLatLon")
            item.Execute()
            item.Tool.OnMouseDown(1, 0, 100, 100)
            ' The tool leaves its form open, and the single visible form with this title is the
            ' one it showed.
            Dim form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text = "Get Lon/Lat" AndAlso f.Visible)
            Try
                Dim shown = Function(format As Integer, nad27 As Boolean) As String
                                ' Each call selects a format and a datum on the open form and
                                ' reads back the text it then shows.
                                Dialogs.Ctl(Of ComboBox)(form, "cbxFormat").SelectedIndex = format
                                Dialogs.Ctl(Of RadioButton)(form, If(nad27, "Option2", "Option1")).Checked = True
                                Return Dialogs.Ctl(Of TextBox)(form, "txtLatLon").Text
                            End Function
                Assert.Equal("105.00586 W   39.99768 N", shown(0, False))
                Assert.Equal("105 0.351 W   39 59.861 N", shown(1, False))
                Assert.Equal("105 0 21.09 W   39 59 51.66 N", shown(2, False))
                Assert.Equal("13S DE 99500 27500", shown(3, False))
                Assert.Equal("13S DQ 99500 27500", shown(4, False))
                Assert.Equal("499500 E 4427500 N Zone 13N", shown(5, False))
                ' NAD 1927 lies about 2" east here; its UTM coordinates are those of that point,
                ' shifted once.
                Assert.Equal("105.00528 W   39.99769 N", shown(0, True))
                ' The NAD 1927 longitude and latitude are projected into NAD 1927 UTM zone 13N
                ' (26713). The form's UTM figures must lie within 2 m of that point.
                Dim place As IPoint = XY(-105.00528, 39.99769)
                place.SpatialReference = New SpatialReferenceEnvironment().CreateGeographicCoordinateSystem(4267)
                place.Project(New SpatialReferenceEnvironment().CreateProjectedCoordinateSystem(26713))
                Dim utm = System.Text.RegularExpressions.Regex.Match(shown(5, True), "^(\d+) E (\d+) N Zone 13N$")
                Assert.True(utm.Success)
                Assert.InRange(CDbl(utm.Groups(1).Value) - place.X, -2, 2)
                Assert.InRange(CDbl(utm.Groups(2).Value) - place.Y, -2, 2)
            Finally
                ' The form is closed even on a failed assert, so it cannot be taken for a later
                ' test's form.
                form.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub OwnershipReportRefusesToRunWithoutAnOutputClass()
        Using fire As New Incident()
            Dim map As IMap = App.MxDocument.FocusMap
            ' A valid layer and field are chosen but no output is browsed. OK then shows the
            ' message and Cancel closes the form.
            Dim owners = AddOwnership(IO.Path.GetDirectoryName(fire.Path), True)
            Dim answers = New Dialogs().Answer("Ownership Report",
                Sub(f)
                    Dialogs.Ctl(Of ComboBox)(f, "cmbLayer").SelectedItem = "Ownership"
                    Dialogs.Ctl(Of ComboBox)(f, "cmbField").SelectedItem = "Owner"
                    Dialogs.Press(f, "cmdOK")
                    Dialogs.Press(f, "cmdCancel")
                End Sub).Message("OK")
            Try
                Click("cmdOwnershipReport", answers)
            Finally
                map.DeleteLayer(owners)
            End Try
            ' The only message is the one about the missing output path.
            Assert.Equal({"Ownership Report: Please enter an output feature class path."}, answers.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub OwnershipReportAsksForALayerWhenNoneIsChosen()
        Using fire As New Incident()
            Dim output = fire.Path & "/OwnersClip"
            Dim answers = New Dialogs().Answer("Ownership Report",
                Sub(f)
                    ' An output is chosen but no layer, so OK must refuse, and Cancel then closes
                    ' the form.
                    Dialogs.Press(f, "cmdBrowse")
                    Dialogs.Press(f, "cmdOK")
                    Dialogs.Press(f, "cmdCancel")
                End Sub).Answer("Create a new feature class...", Sub(f) Fill(f, output)).Message("OK")
            Click("cmdOwnershipReport", answers)
            Assert.Equal({"Ownership Report: Please choose an ownership layer."}, answers.Messages)
            ' The incident file is read as text, and no OwnersClip in it shows that no output
            ' class was created.
            Assert.DoesNotContain("OwnersClip", IO.File.ReadAllText(fire.Path))
        End Using
    End Sub

    <Fact>
    Public Sub LayoutToolsWorkOnlyInLayoutViewAndGetLatLonOnlyInDataView()
        Using New Incident()
            Dim doc = App.MxDocument
            Dim layoutTools = {"toolAddDateTimeToLayout", "toolAddUserToLayout", "toolAddDatum", "toolAddESRIProjName",
                               "toolAddProjParam", "toolAddRelativeScale", "toolAddNorthArrow", "toolAddFirepointTab"}
            ' In the data view every layout tool is disabled and Get Lat/Lon is enabled. In the
            ' layout view both states reverse.
            Assert.All(layoutTools, Sub(t) Assert.False(Item(t).Command.Enabled, t))
            Assert.True(Item("toolGetLatLon").Command.Enabled)
            doc.ActiveView = CType(doc.PageLayout, IActiveView)
            Try
                Assert.All(layoutTools, Sub(t) Assert.True(Item(t).Command.Enabled, t))
                Assert.False(Item("toolGetLatLon").Command.Enabled)
            Finally
                doc.ActiveView = CType(doc.FocusMap, IActiveView)
            End Try
        End Using
    End Sub

    ' ---------------------------------------------------------------- helpers

    ''' <summary>
    ''' Makes the tool current and clicks the view at (x, y) with the left button; returns the
    ''' one element the click added to the page, placed at the clicked point of the page.
    ''' </summary>
    Private Shared Function ClickLayout(ByVal tool As String, ByVal x As Integer, ByVal y As Integer) As ITextElement
        ' The page's elements are listed before and after the click. Exactly one new element is
        ' expected.
        Dim page = CType(App.MxDocument.PageLayout, IGraphicsContainer)
        Dim before = Elements(page)
        Dim item = Session.Item(tool)
        Assert.True(item.Command.Enabled, tool & " is not enabled in layout view")
        item.Execute()
        item.Tool.OnMouseDown(1, 0, x, y)
        Dim added = Elements(page).Except(before).Single()
        Dim at = App.ToMapPoint(x, y)
        ' The new element's lower-left corner must be at the clicked point of the page, to 6
        ' decimals.
        Assert.Equal(at.X, added.Geometry.Envelope.XMin, 6)
        Assert.Equal(at.Y, added.Geometry.Envelope.YMin, 6)
        ' The element is removed so that later clicks on the page find only their own.
        page.DeleteElement(added)
        Return CType(added, ITextElement)
    End Function

    Private Shared Function Elements(ByVal container As IGraphicsContainer) As List(Of IElement)
        Dim result As New List(Of IElement)
        ' Reset starts the container's enumeration from its first element, so a list taken earlier
        ' does not affect this one.
        container.Reset()
        Dim e = container.Next()
        While e IsNot Nothing
            result.Add(e)
            e = container.Next()
        End While
        Return result
    End Function


    ''' <summary>Copies the current features to history with this date and time stamp.</summary>
    Private Shared Sub CopyToHistory(ByVal stamp As Date)
        Click("cmdCopyToHistory", New Dialogs().Answer("Copy To History",
            Sub(f)
                ' The date picker takes only the date part and the time picker the full stamp.
                Dialogs.Ctl(Of DateTimePicker)(f, "DTPDateStamp").Value = stamp.Date
                Dialogs.Ctl(Of DateTimePicker)(f, "DTPTimeStamp").Value = stamp
                Dialogs.Press(f, "cmdOK")
            End Sub))
    End Sub

    ''' <summary>Clicks the report command and returns the text frmReport shows.</summary>
    Private Shared Function Report(ByVal command As String) As String
        Dim text As String = Nothing
        Click(command, New Dialogs().Answer("frmReport",
            Sub(f)
                text = Dialogs.Ctl(Of TextBox)(f, "txtReport").Text
                Dialogs.Press(f, "cmdOK")
            End Sub))
        Return text
    End Function

    Private Shared Function Layer(ByVal name As String) As IFeatureLayer
        ' The match is on the feature class's dataset name, not the layer's display name, so a
        ' renamed layer is still found.
        Return Layers().OfType(Of IFeatureLayer)().First(Function(l) CType(l.FeatureClass, IDataset).Name = name)
    End Function

    ''' <summary>
    ''' A new incident with a fire: its perimeter (a 1000 m square), two perimeter sectors, two
    ''' firelines of different types and two fire points; the edit session stays open until disposed.
    ''' </summary>
    Friend NotInheritable Class Incident
        Implements IDisposable

        ''' <summary>
        ''' Path is the incident geodatabase as NewIncident returned it, and it is used to place
        ''' output and owner data beside it.
        ''' </summary>
        Public ReadOnly Path As String
        Public ReadOnly Workspace As IWorkspace

        ''' <summary>The forms that opened unasked while the features were stored (error messages).</summary>
        Public ReadOnly Unexpected As New List(Of String)

        Public Sub New()
            ' The contact is the name the user tool shows on the page, and 9.5 is the declination
            ' used for the north arrow.
            Path = NewIncident(more:=Sub(f)
                                         Dialogs.Ctl(Of TextBox)(f, "txtContact").Text = "J. Smith"
                                         Dialogs.Ctl(Of TextBox)(f, "txtMagDec").Text = "9.5"
                                     End Sub)
            ' The closer is created before any feature is stored, so forms that open during
            ' storing are caught and closed.
            Dim closer As New Dialogs()
            Workspace = CType(Layer("FirePolygon").FeatureClass, IDataset).Workspace
            ' The session is started on the workspace that holds the incident's classes, as the
            ' Editor menu would start it.
            App.Editor.StartEditing(Workspace)
            Dim c = {XY(X0, Y0), XY(X0, Y0 + 1000), XY(X0 + 1000, Y0 + 1000), XY(X0 + 1000, Y0)}
            Add("FirePolygon", Shape(True, c))
            ' The sectors meet at the square's corners: one runs along the west and north sides,
            ' the other along the east and south sides. They are divisions 1 and 2 of branch 1.
            Add("PerimeterSector", Shape(False, c(0), c(1), c(2)), "ZoneID", "Z1", "BranchID", 1, "DivisionID", 1, "SectorID", 0)
            Add("PerimeterSector", Shape(False, c(2), c(3), c(0)), "ZoneID", "Z1", "BranchID", 1, "DivisionID", 2, "SectorID", 0)
            ' Both firelines run west from the square's western corners, 500 m long as type 1 and
            ' 800 m long as type 2.
            Add("Fireline", Shape(False, c(0), XY(X0 - 500, Y0)), "ZoneID", "Z1", "FLType", 1)
            Add("Fireline", Shape(False, c(1), XY(X0 - 800, Y0 + 1000)), "ZoneID", "Z1", "FLType", 2)
            ' The camp is at the square's centre and the spot 200 m east and 800 m north of its
            ' corner.
            Add("Firepoint", XY(X0 + 500, Y0 + 500), "PointName", "Camp", "PTType", 8)
            Add("Firepoint", XY(X0 + 200, Y0 + 800), "PointName", "Spot", "PTType", 1)
            App.Editor.SaveEdits()
            ' Pending window messages are handled before the closer is disposed, so forms that
            ' opened during the save are counted as well.
            Application.DoEvents()
            closer.Dispose()
            Unexpected.AddRange(closer.Unexpected)
        End Sub

        Public Function Add(ByVal className As String, ByVal geometry As IGeometry, ParamArray values() As Object) As IFeature
            Dim fc = Layer(className).FeatureClass
            ' The geometry takes the target class's spatial reference, so coordinates given in
            ' zone 13N are stored as they stand.
            geometry.SpatialReference = CType(fc, IGeoDataset).SpatialReference
            ' Each feature is added within its own editor operation, as an edit made through the
            ' Editor would be.
            App.Editor.StartOperation()
            Dim f = fc.CreateFeature()
            f.Shape = geometry
            ' The values alternate between a field name and its value, so the loop steps by two,
            ' reading name i and value i + 1.
            For i = 0 To values.Length - 1 Step 2
                f.Value(fc.FindField(CStr(values(i)))) = values(i + 1)
            Next
            f.Store()
            App.Editor.StopOperation("Add")
            Return f
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Edits are saved when the session ends, so the features stay in the incident's
            ' geodatabase after the test.
            App.Editor.StopEditing(True)
        End Sub
    End Class

End Class
