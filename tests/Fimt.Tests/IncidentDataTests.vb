Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The jobs on an incident's features, run from the host's toolbar: history, export, metadata,
''' symbols, labels and layout. Each test makes its own incident and edits it as the host's Editor
''' menu does.
''' </summary>
Public Class IncidentDataTests

    <Fact>
    Public Sub CopyToHistoryStampsTheSnapshot()
        Dim ws = EditIncident()
        Try
            ' This feature's Label of "east" is what the last assertion looks for in the history
            ' row, which shows that attribute values travel with the copied shape.
            AddFeature(ws, "FirePolygon", Square(500000, 4427000, 1000), "Label", "east")
            Dim answers As New Dialogs()
            ' The handler given for the "Copy To History" form sets its date and time pickers and
            ' presses OK, so the command runs with a fixed snapshot stamp and not the clock.
            answers.Answer("Copy To History",
                Sub(f)
                    Dialogs.Ctl(Of DateTimePicker)(f, "DTPDateStamp").Value = New Date(2024, 8, 3)
                    ' Only the time of day from this picker is checked: 9:05 must come back as the
                    ' four-digit text "0905" in SnapshotTime, while the date picker alone supplies
                    ' SnapshotDate.
                    Dialogs.Ctl(Of DateTimePicker)(f, "DTPTimeStamp").Value = New Date(2024, 8, 3, 9, 5, 0)
                    Dialogs.Press(f, "cmdOK")
                End Sub)
            Click("cmdCopyToHistory", answers)
            ' The new incident's history class must hold exactly the one copied polygon, so Single
            ' fails if the copy wrote nothing or wrote twice.
            Dim rows = RowsOf(ws, "Hist_FirePolygon")
            Assert.Single(rows)
            ' Taking .Date drops any time of day stored in SnapshotDate, so only the calendar day
            ' is compared.
            Assert.Equal(New Date(2024, 8, 3), CDate(rows(0)("SnapshotDate")).Date)
            Assert.Equal("0905", rows(0)("SnapshotTime"))
            Assert.Equal("east", rows(0)("Label"))
        Finally
            App.Editor.StopEditing(True)
        End Try
    End Sub

    <Fact>
    Public Sub DrawHistoryOrdersSnapshotsAndColoursThemFromTheRamp()
        Dim ws = EditIncident()
        Try
            ' The two snapshots are stored out of time order: the later one (4 August 08:00, a 2
            ' km square) goes first and the earlier one (3 August 14:00, a 1 km square) second.
            AddFeature(ws, "Hist_FirePolygon", Square(500000, 4427000, 2000), "SnapshotDate", New Date(2024, 8, 4), "SnapshotTime", "0800")
            AddFeature(ws, "Hist_FirePolygon", Square(500000, 4427000, 1000), "SnapshotDate", New Date(2024, 8, 3), "SnapshotTime", "1400")
            ' Drawn from the layout view, which shows the same focus map.
            Menu("View", "Layout View")
            Click("cmdDrawHistory", New Dialogs())
            ' Rows are read in the order Rows returns them, which the expected {2, 1} takes as
            ' insertion order: the 4 August snapshot gets 2 and the 3 August one gets 1, so draw
            ' order rises with time and not with storage order.
            Assert.Equal({2, 1}, RowsOf(ws, "Hist_FirePolygon").Select(Function(r) CInt(r("DrawOrder"))))
            Dim renderer As IClassBreaksRenderer = CType(LayerOf(ws, "Hist_FirePolygon"), IGeoFeatureLayer).Renderer
            Assert.Equal(2, renderer.BreakCount)
            ' The acres are those the editor's measures stamped on the 1 km square.
            Assert.EndsWith("14:00 - 247 acres", renderer.Label(0))
            ' The earliest break takes 255 255 115 and the latest takes 168 0 0, so the two
            ' snapshots sit at opposite colours of the ramp.
            Assert.Equal("255 255 115", ColorOf(renderer.Symbol(0)))
            Assert.Equal("168 0 0", ColorOf(renderer.Symbol(1)))
        Finally
            ' Returning to the data view inside Finally means a failed assertion still leaves the
            ' host out of layout view.
            Menu("View", "Data View")
            App.Editor.StopEditing(True)
        End Try
    End Sub

    <Fact>
    Public Sub CopyToDataframeLoadsTheIncidentIntoAnotherMapOnly()
        ' No edit session is needed here, because the command only adds layers.
        NewIncident()
        ' The first map is kept so it can be made the focus again later. Inserting a data frame
        ' makes the new map the focus map, which is why the next line can take it from FocusMap.
        Dim first = App.MxDocument.FocusMap
        Menu("Insert", "Data Frame")
        Dim other As IMap = App.MxDocument.FocusMap
        Try
            ' This run passes no answers, so the first copy is expected to finish without any form
            ' or message.
            Click("cmdCopyToDataframe")
            ' The incident comes in as a first layer named Ridge::U1::42, with FirePolygon
            ' somewhere among the layers below it.
            Assert.Equal("Ridge::U1::42", other.Layer(0).Name)
            Assert.Contains("FirePolygon", Layers(other).Select(Function(l) l.Name))
        Finally
            ' Making the first map active again in Finally means the second copy below, and any
            ' later test, works from the original focus map.
            Contents(first, "Activate")
        End Try
        Assert.Same(first, App.MxDocument.FocusMap)
        Dim answers = New Dialogs().Message("OK")
        ' The second copy runs from the first map again and finds the other frame already holding
        ' the incident. It shows a message, answered with OK, and loads nothing more.
        Click("cmdCopyToDataframe", answers)
        Assert.Contains("already contains the current FIMT Incident", answers.Messages.Single())
    End Sub

    <Fact>
    Public Sub ExportPerimeterWritesANewPersonalGeodatabase()
        Dim ws = EditIncident()
        ' The export is looked for in this folder, and Single() fails if anything other than
        ' exactly one .mdb lands there.
        Dim folder = NewFolder()
        Try
            AddFeature(ws, "FirePolygon", Square(500000, 4427000, 1000), "Label", "east")
            Dim answers = New Dialogs().Answer("Select Destination Folder", Sub(f) Fill(f, folder)).Message("OK")
            Click("cmdExportPerimToGDB", answers)
            Dim mdb = IO.Directory.GetFiles(folder, "*.mdb").Single()
            ' The file name must carry the fire name, then unit and number run together as "U142",
            ' then the geometry kind and the class name, all between underscores.
            Assert.Contains("_Ridge_U142_Poly_FirePolygon_", IO.Path.GetFileName(mdb))
            ' AccessWorkspaceFactory opens personal geodatabase (.mdb) files, so the exported
            ' FirePolygon class is read back from the new file itself.
            Dim exported = CType(New AccessWorkspaceFactory().OpenFromFile(mdb, 0), IFeatureWorkspace)
            Assert.Equal("east", RowsOf(exported, "FirePolygon").Single()("Label"))
        Finally
            App.Editor.StopEditing(True)
        End Try
    End Sub

    <Fact>
    Public Sub ExportToShapeWritesCodedValuesAsNamesAndCodes()
        Dim ws = EditIncident()
        Dim folder = NewFolder()
        Try
            ' FLType holds a code from the FIMTFirelineType domain. Index 1 is the domain's second
            ' coded value, and its code goes into the feature while its name is expected in the
            ' shapefile.
            Dim types = CType(CType(ws, IWorkspaceDomains).DomainByName("FIMTFirelineType"), ICodedValueDomain)
            AddFeature(ws, "Fireline", Shape(False, XY(500000, 4427000), XY(501000, 4427000)), "Label", "north", "FLType", types.Value(1))
            ' The second row's label stays empty: it must not take the first row's.
            AddFeature(ws, "Fireline", Shape(False, XY(500000, 4428000), XY(501000, 4428000)))
            Dim answers = New Dialogs().Answer("Destination Folder (choose a top-level folder)", Sub(f) Fill(f, folder)).Message("OK")
            Click("cmdExportToShape", answers)
            ' The message is split at its first ": " and the text after it is checked. The count
            ' of 1 matches the one class given features here.
            Assert.StartsWith("1 Shape files were written", answers.Messages.Single().Split({": "}, 2, StringSplitOptions.None)(1))
            ' The shapefile's name is found by its "_Line_Fireline_" part, so Single() fails
            ' unless exactly one such file was written.
            Dim name = IO.Path.GetFileNameWithoutExtension(IO.Directory.GetFiles(folder, "*_Line_Fireline_*.shp").Single())
            Dim shapes = CType(New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(folder, 0), IFeatureWorkspace)
            Dim lines = RowsOf(shapes, name)
            ' A missing label may come back as DBNull or as text. DBNull is mapped to "" and Trim
            ' strips any padding from the dBase text field, so both forms compare equal to an
            ' empty label.
            Assert.Equal({"north", ""}, lines.Select(Function(r) If(IsDBNull(r("Label")), "", CStr(r("Label")).Trim())))
            ' The coded value is split in two: FLType holds the domain name and FLTypeCd holds the
            ' numeric code.
            Assert.Equal(types.Name(1), lines(0)("FLType"))
            Assert.Equal(CInt(types.Value(1)), CInt(lines(0)("FLTypeCd")))
        Finally
            App.Editor.StopEditing(True)
        End Try
    End Sub

    <Fact>
    Public Sub UpdateFireNameStampsNewFeaturesWhileOnAndAllOnItsButton()
        Dim ws = EditIncident()
        Try
            ' Auto update is turned off first, so the stamping that follows can be seen to come
            ' from the button alone.
            Click("cmdUpdateFireName", New Dialogs().Answer("Update Fire Name and Number", Sub(f) Toggle(f, "chkAutoUpdate", False, "btnOk")))
            Assert.False(Item("cmdUpdateFireName").Command.Checked)
            ' While auto update is off, a new point keeps the Fire_Name it was stored with.
            Dim point = AddFeature(ws, "Firepoint", XY(500000, 4427000), "Fire_Name", "Old")
            Assert.Equal("Old", point.Value(point.Fields.FindField("Fire_Name")))
            Dim answers = New Dialogs().Answer("Update Fire Name and Number",
                Sub(f)
                    ' Pressing the update button stamps every existing feature, and only then is
                    ' auto update switched back on before OK.
                    Dialogs.Press(f, "cmdUpdateFireNamesNumbers")
                    Toggle(f, "chkAutoUpdate", True, "btnOk")
                End Sub).Message("OK")
            Click("cmdUpdateFireName", answers)
            Dim stamped = RowsOf(ws, "Firepoint").Single()
            ' The expected values follow the array's field order of Fire_Name, Fire_Num and
            ' Unit_ID.
            Assert.Equal({"Ridge", "42", "U1"}, {stamped("Fire_Name"), stamped("Fire_Num"), stamped("Unit_ID")})
            ' This line is stored with no Fire_Name at all. With auto update back on, the value
            ' read right after Store must already be "Ridge", so the stamp is written as the
            ' feature is created.
            Dim fireline = AddFeature(ws, "Fireline", Shape(False, XY(500000, 4427000), XY(501000, 4427000)))
            Assert.Equal("Ridge", fireline.Value(fireline.Fields.FindField("Fire_Name")))
        Finally
            App.Editor.StopEditing(True)
        End Try
    End Sub

    <Fact>
    Public Sub UpdateLayerMetadataWritesOnEditsWhileOnAndAllLayersOnItsButton()
        Dim ws = EditIncident()
        Try
            ' Auto update of metadata is switched off before the first edit, so that edit must
            ' leave the class metadata without the incident title.
            Click("cmdUpdateLayerMetadata", New Dialogs().Answer("Update Layer Metadata", Sub(f) Toggle(f, "chkAutoUpdate", False, "btnOk")))
            AddFeature(ws, "Firepoint", XY(500000, 4427000))
            Assert.DoesNotContain("Ridge::U1::42", MetadataOf(ws, "Firepoint"))
            Dim answers = New Dialogs().Answer("Update Layer Metadata",
                Sub(f)
                    Dialogs.Press(f, "cmdUpdateMetadata")
                    Toggle(f, "chkAutoUpdate", True, "btnOk")
                End Sub).Message("OK")
            Click("cmdUpdateLayerMetadata", answers)
            ' The button rewrites metadata for every incident layer, and the message gives the
            ' count, which is five for a new incident.
            Assert.EndsWith("Metadata updated for 5 layers.", answers.Messages.Single())
            Assert.Contains("<title>Ridge::U1::42</title>", MetadataOf(ws, "Firepoint"))
            ' The capture fields feed the metadata: the date 3 August 2024 becomes pubdate
            ' "20240803" (yyyyMMdd) and the time "1430" is copied into pubtime as it stands.
            AddFeature(ws, "Fireline", Shape(False, XY(500000, 4427000), XY(501000, 4427000)), "CaptureDate", New Date(2024, 8, 3), "CaptureTime", "1430")
            Assert.Contains("<pubtime>1430</pubtime>", MetadataOf(ws, "Fireline"))
            Assert.Contains("<pubdate>20240803</pubdate>", MetadataOf(ws, "Fireline"))
        Finally
            App.Editor.StopEditing(True)
        End Try
    End Sub

    <Fact>
    Public Sub EditFeatureMetadataWritesEverySelectedFeature()
        Dim ws = EditIncident()
        ' The variable is declared outside Try so Finally can clear the selection, but only if the
        ' layer was found.
        Dim layer As IFeatureSelection = Nothing
        Try
            layer = CType(LayerOf(ws, "Firepoint"), IFeatureSelection)
            ' Both points are put straight into the layer's selection, which is the set the
            ' command walks.
            layer.Add(AddFeature(ws, "Firepoint", XY(500000, 4427000)))
            layer.Add(AddFeature(ws, "Firepoint", XY(500100, 4427000)))
            Dim answers = New Dialogs().Answer("Feature-Level Metadata",
                Sub(f)
                    Dialogs.Ctl(Of TextBox)(f, "txtAgency").Text = "BLM"
                    Dialogs.Ctl(Of TextBox)(f, "txtComments").Text = "walked"
                    Dialogs.Press(f, "OK_Button")
                End Sub).Message("OK")
            Click("cmdEditFeatureMetadata", answers)
            Assert.Contains("applied to all selected features", answers.Messages.Single())
            ' Assert.All checks every Firepoint row, and both rows were selected, so both must
            ' carry the typed agency and comments.
            Assert.All(RowsOf(ws, "Firepoint"), Sub(r) Assert.Equal({"BLM", "walked"}, {r("Agency"), r("Comments")}))
        Finally
            If layer IsNot Nothing Then layer.Clear()
            App.Editor.StopEditing(True)
        End Try
    End Sub

    <Fact>
    Public Sub ChangeLayoutPutsTheTemplatesPageOnTheDocumentsMap()
        NewIncident()
        Dim doc = App.MxDocument
        ' The original page layout is kept for restoring. The layout view is made active so the
        ' command runs the way it would from layout view.
        Dim before = doc.PageLayout
        doc.ActiveView = CType(before, IActiveView)
        Dim listed As String() = Nothing
        Try
            Dim answers = New Dialogs().Answer("Change Layout Template",
                Sub(f)
                    ' The list's items are captured inside the handler because the form is gone
                    ' once the click returns.
                    Dim list = Dialogs.Ctl(Of ListBox)(f, "lstFiles")
                    listed = list.Items.Cast(Of String)().ToArray()
                    list.SelectedItem = listed.First(Function(n) n.EndsWith("Letter Landscape"))
                    Dialogs.Press(f, "OK_Button")
                End Sub)
            Click("cmdChangeLayout", answers)
            ' The form cuts the names at the last "\"; Mono lists "...\Templates\" files as
            ' "...\Templates\/Letter_Landscape.mxd", so here each name keeps a leading "/".
            Assert.Equal({"Letter Landscape", "Letter Portrait"}, listed.Select(Function(n) n.TrimStart("/"c)).OrderBy(Function(n) n))
            Dim container = CType(doc.PageLayout, IGraphicsContainer)
            Assert.NotSame(before, doc.PageLayout)
            ' Reset is needed before Next so the container starts at its first element, which must
            ' be the map frame.
            container.Reset()
            Dim frame = CType(container.Next(), IMapFrame)
            Assert.Same(doc.FocusMap, frame.Map)
            ' The new page's frame is expected to be 10.0 page units wide.
            Assert.Equal(10.0, CType(frame, IElement).Geometry.Envelope.Width)
            ' The host's layout view shows the new page as it showed the first.
            Assert.Equal(PageShown(before), PageShown(doc.PageLayout))
        Finally
            ' The first page layout and the data view are put back even when an assertion fails.
            doc.PageLayout = before
            doc.ActiveView = CType(doc.FocusMap, IActiveView)
        End Try
    End Sub

    <Fact>
    Public Sub IncidentSymbolsLoadsTheBlackAndWhiteSetScalesItAndDropsUnusedValues()
        Dim ws = EditIncident()
        Try
            ' Only break type 2 and point type 1 are used, so Remove Unused should leave
            ' AssignmentBreak with a single value.
            AddFeature(ws, "AssignmentBreak", XY(500000, 4427000), "BreakType", 2)
            AddFeature(ws, "Firepoint", XY(500000, 4427000), "PTType", 1)
            Dim answers = New Dialogs().Answer("Symbols and Labels",
                Sub(f)
                    ' The buttons are pressed in this order: choose the black-and-white set,
                    ' enlarge markers and labels, bold the text, drop unused values, then close.
                    For Each button In {"cmdBW", "cmdIncreaseMarker", "cmdIncreaseLabel", "cmdBoldText", "cmdRemUnused", "cmdClose"}
                        Dialogs.Press(f, button)
                    Next
                End Sub).Message("OK")
            Click("cmdIncidentSymbols", answers)
            Dim spot = CType(CType(LayerOf(ws, "Firepoint"), IGeoFeatureLayer).Renderer, IUniqueValueRenderer).Symbol("1")
            Assert.Equal("76 76 76", ColorOf(spot))
            ' The expected sizes 11, 7.7 and 8.8 are 1.1 times 10, 7 and 8. The last argument
            ' gives the number of decimal places compared.
            Assert.Equal(11.0, CType(spot, IMarkerSymbol).Size, 6)
            Dim breaks = CType(LayerOf(ws, "AssignmentBreak"), IGeoFeatureLayer)
            Dim renderer = CType(breaks.Renderer, IUniqueValueRenderer)
            Assert.Equal(1, renderer.ValueCount)
            Assert.Equal(7.7, CType(renderer.Symbol("2"), IMarkerSymbol).Size, 6)
            Dim text = Labels(breaks).Symbol
            Assert.Equal(8.8, text.Size, 6)
            Assert.True(text.Font.Bold)
        Finally
            App.Editor.StopEditing(True)
        End Try
    End Sub

    <Fact>
    Public Sub IncidentSymbolsResetAfterASetKeepsTheSetsSizesAndTheLabelsFirstSize()
        ' No edit session is started; the workspace is opened only so LayerOf can match layers to
        ' it.
        Dim ws = CType(New AccessWorkspaceFactory().OpenFromFile(NewIncident(), 0), IFeatureWorkspace)
        Dim shown As String = Nothing
        Dim answers = New Dialogs().Answer("Symbols and Labels",
            Sub(f)
                Dialogs.Press(f, "cmdIncreaseMarker")
                Dialogs.Press(f, "cmdIncreaseLabel")
                Dialogs.Press(f, "cmdNoHaloColor")
                ' The size label is read after one increase and after a set is chosen, and before
                ' any reset.
                shown = Dialogs.Ctl(Of Label)(f, "lblMarkerSize").Text
                Dialogs.Press(f, "cmdResetMarker")
                Dialogs.Press(f, "cmdResetLabel")
                Dialogs.Press(f, "cmdClose")
            End Sub)
        Dim points = CType(LayerOf(ws, "Firepoint"), IGeoFeatureLayer)
        ' The label size is read before the command runs, to compare against after Reset.
        Dim before = Labels(points).Symbol.Size
        Click("cmdIncidentSymbols", answers)
        ' A set leaves the labels as they were, so Reset takes them back to their first size.
        Assert.Equal(before, Labels(points).Symbol.Size, 6)
        Dim renderer = CType(points.Renderer, IUniqueValueRenderer)
        ' FirePointNoHalo.lyr's own sizes: 10 for value 1, 8 for the others.
        Assert.Equal({10.0, 8.0}, {CType(renderer.Symbol("1"), IMarkerSymbol).Size, CType(renderer.Symbol("2"), IMarkerSymbol).Size})
        ' The label shows 100% even though Increase was pressed before the set was chosen.
        ' Removing " %" lets either spacing of the percent sign match.
        Assert.Equal("Marker Size: 100%", shown.Replace(" %", "%"))
    End Sub

    <Fact>
    Public Sub MultiFieldLabelStacksTheCheckedFieldsOnTheChosenLayer()
        Dim ws = CType(New AccessWorkspaceFactory().OpenFromFile(NewIncident(), 0), IFeatureWorkspace)
        Dim answers = New Dialogs().Answer("Label Multiple Fields",
            Sub(f)
                Dialogs.Ctl(Of ComboBox)(f, "cmbLayers").SelectedItem = "Firepoint"
                Dim fields = Dialogs.Ctl(Of CheckedListBox)(f, "lstFieldNames")
                fields.SetItemChecked(fields.Items.IndexOf("Label"), True)
                fields.SetItemChecked(fields.Items.IndexOf("PointName"), True)
                Dialogs.Ctl(Of CheckBox)(f, "chkIncludeFieldNames").Checked = True
                Dialogs.Press(f, "cmdLabel")
                Dialogs.Press(f, "cmdClose")
            End Sub)
        Click("cmdMultiFieldLabel", answers)
        Dim points = CType(LayerOf(ws, "Firepoint"), IGeoFeatureLayer)
        ' Each checked field becomes "name: [field]" when field names are included, and the fields
        ' are joined with vbcrlf so they stack on separate lines.
        Assert.Equal("""Label"" &"": "" &[Label] & vbcrlf & ""PointName"" &"": "" &[PointName]", Labels(points).Expression)
        Assert.True(points.DisplayAnnotation)
    End Sub

    <Fact>
    Public Sub MultiFieldLabelOnAHistoryLayerLabelsThatLayerOnly()
        Dim ws = CType(New AccessWorkspaceFactory().OpenFromFile(NewIncident(), 0), IFeatureWorkspace)
        Dim answers = New Dialogs().Answer("Label Multiple Fields",
            Sub(f)
                ' Choosing a history layer with one field and no field names gives the bare
                ' expression [PointName].
                Dialogs.Ctl(Of ComboBox)(f, "cmbLayers").SelectedItem = "Hist_Firepoint"
                Dim fields = Dialogs.Ctl(Of CheckedListBox)(f, "lstFieldNames")
                fields.SetItemChecked(fields.Items.IndexOf("PointName"), True)
                Dialogs.Press(f, "cmdLabel")
                Dialogs.Press(f, "cmdClose")
            End Sub)
        Click("cmdMultiFieldLabel", answers)
        Assert.Equal("[PointName]", Labels(LayerOf(ws, "Hist_Firepoint")).Expression)
        ' Labelling the history layer must leave the live Firepoint layer's expression as it was.
        Assert.NotEqual("[PointName]", Labels(LayerOf(ws, "Firepoint")).Expression)
    End Sub

    ' ------------------------------------------------------------------ helpers

    ''' <summary>The page area a page layout's display shows, and the view's size in pixels.</summary>
    Private Shared Function PageShown(ByVal layout As IPageLayout) As String
        ' The coclass cast exposes the bounds and device size, which are joined into one string so
        ' two layouts' views can be compared with a single Equal.
        Dim t = CType(CType(layout, IActiveView).ScreenDisplay.DisplayTransformation, DisplayTransformation)
        Return String.Join(" ", t.BoundsXMin, t.BoundsYMin, t.BoundsXMax, t.BoundsYMax, t.DeviceWidth, t.DeviceHeight)
    End Function

    Private Shared Function MetadataOf(ByVal ws As IFeatureWorkspace, ByVal className As String) As String
        ' The class metadata comes back as XML text, so tests check it for elements by plain
        ' substring.
        Return CType(CType(ws.OpenFeatureClass(className), IMetadata).Metadata, ESRI.ArcGIS.esriSystem.XmlPropertySet).GetXml()
    End Function

    ''' <summary>A new incident with an edit session on its geodatabase, as the host's Editor menu starts it.</summary>
    Private Shared Function EditIncident() As IFeatureWorkspace
        Dim ws = New AccessWorkspaceFactory().OpenFromFile(NewIncident(), 0)
        Guarded(Sub() App.Editor.StartEditing(ws))
        Return CType(ws, IFeatureWorkspace)
    End Function

    ''' <summary>Stores a feature of the class with its shape and field values (name, value, ...).</summary>
    Private Shared Function AddFeature(ByVal ws As IFeatureWorkspace, ByVal className As String, ByVal shape As IGeometry, ParamArray values() As Object) As IFeature
        Dim fc = ws.OpenFeatureClass(className)
        ' The class's spatial reference is set on the shape before it is assigned, so the
        ' coordinates are read in that system.
        shape.SpatialReference = CType(fc, IGeoDataset).SpatialReference
        Dim f = fc.CreateFeature()
        f.Shape = shape
        ' The values come in name, value pairs, and an odd count makes values(i + 1) run past the
        ' end of the array.
        For i = 0 To values.Length - 1 Step 2
            f.Value(f.Fields.FindField(CStr(values(i)))) = values(i + 1)
        Next
        Guarded(AddressOf f.Store)
        Return f
    End Function

    ''' <summary>The rows of a table as field name to value.</summary>
    Private Shared Function RowsOf(ByVal ws As IFeatureWorkspace, ByVal table As String) As List(Of Dictionary(Of String, Object))
        ' Each row becomes a dictionary keyed by field name, including system fields such as the
        ' shape, in the order Rows yields them.
        Return Rows(ws, table).Select(Function(row) Enumerable.Range(0, row.Fields.FieldCount).ToDictionary(Function(i) row.Fields.Field(i).Name, Function(i) row.Value(i))).ToList()
    End Function

    ''' <summary>The focus map's layer of the class in this workspace.</summary>
    Private Shared Function LayerOf(ByVal ws As IFeatureWorkspace, ByVal className As String) As IFeatureLayer
        ' The layer is matched on both class name and workspace object, so a same-named class from
        ' another incident's geodatabase is not picked. First throws if nothing matches.
        Return Layers().OfType(Of IFeatureLayer)().First(Function(l) l.FeatureClass IsNot Nothing AndAlso CType(l.FeatureClass, IDataset).Name = className AndAlso CType(l.FeatureClass, IDataset).Workspace Is ws)
    End Function

    ''' <summary>The layer's first label class, the one the add-in's label commands change.</summary>
    Private Shared Function Labels(ByVal layer As IFeatureLayer) As ILabelEngineLayerProperties
        Dim first As IAnnotateLayerProperties = Nothing
        ' Only the first label class is fetched; the other out arguments are not wanted and are
        ' passed as Nothing.
        CType(layer, IGeoFeatureLayer).AnnotationProperties.QueryItem(0, first, Nothing, Nothing)
        Return CType(first, ILabelEngineLayerProperties)
    End Function

    Private Shared Function ColorOf(ByVal symbol As ISymbol) As String
        ' CObj makes the Color read late-bound, so any symbol type that has a Color property
        ' works. The colour is returned as "R G B".
        Dim c As IRgbColor = CObj(symbol).Color
        Return c.Red & " " & c.Green & " " & c.Blue
    End Function

End Class
