Imports System.IO
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' The incident's life in the document, run from the host: the extension's start and document
''' events, open, switch, edit, information, archive and the log.
''' </summary>
Public Class IncidentSessionTests

    ''' <summary>
    ''' Read anew from the extension on each use, so after an open, switch or removal the assertions
    ''' see whichever incident is active at that moment, not one captured earlier.
    ''' </summary>
    Private Shared ReadOnly Property Info As Fimt.IIncidentInfo
        Get
            Return Fimt.modCom_Extension.GetIncidentInfo()
        End Get
    End Property

    ''' <summary>The FIMT_IncidentInfo properties as written in the geodatabase's file.</summary>
    Private Shared Function SavedProps(ByVal gdbPath As String) As Dictionary(Of String, String)
        ' A geodatabase folder is read through the gdb.xml inside it, and any other path is read
        ' as XML itself. Each row of the incident table becomes one entry keyed by Property. A
        ' null Prop_Value becomes an empty string, so a deleted property is absent from the
        ' dictionary rather than empty.
        Dim ds As New DataSet()
        ds.ReadXml(If(Directory.Exists(gdbPath), Path.Combine(gdbPath, "gdb.xml"), gdbPath))
        Return ds.Tables("FIMT_IncidentInfo").Rows.Cast(Of DataRow)().ToDictionary(Function(r) CStr(r("Property")), Function(r) If(IsDBNull(r("Prop_Value")), "", CStr(r("Prop_Value"))))
    End Function

    ''' <summary>A new incident of this name (unit U1, number 42), made through New Incident.</summary>
    Private Shared Function Incident(ByVal name As String, Optional ByVal fileGdb As Boolean = False) As String
        ' The incident made here gets the group layer name::U1::42, for example Alder::U1::42,
        ' which later tests use to find or choose it.
        Return NewIncident(fileGdb, Sub(f) Dialogs.Ctl(Of TextBox)(f, "txtIncName").Text = name)
    End Function

    <Fact>
    Public Sub OpenedDocumentMakesItsIncidentActiveAndSnapsToFireline()
        Dim gdb = Incident("Mesa")
        ' A new document leaves no incident active, with no workspace and an empty name, so the
        ' asserts after the open can pass only if opening the document makes the incident active
        ' again.
        Guarded(AddressOf App.MxDocument.CreateNew)
        Assert.Null(Info.IncidentWorkspace)
        Assert.Equal("", Info.IncidentName)

        Dim mxd = Path.Combine(Path.GetDirectoryName(gdb), "Mesa.mxd")
        ' The document holds a group layer named after the incident, and both of its feature
        ' layers point at the incident's geodatabase by class name.
        File.WriteAllText(mxd, "<MapDocument><PageLayout><MapFrame map=""Layers"" xmin=""0.5"" ymin=""0.5"" xmax=""8"" ymax=""10.5"">" &
            "<GroupLayer name=""Mesa::U1::42""><FeatureLayer name=""Fireline"" workspace=""" & gdb & """ class=""FireLine"" />" &
            "<FeatureLayer name=""Fire Polygon"" workspace=""" & gdb & """ class=""FirePolygon"" /></GroupLayer>" &
            "</MapFrame></PageLayout></MapDocument>")
        Guarded(Sub() App.MxDocument.Open(mxd))
        Assert.Equal(gdb, Info.IncidentWorkspace.PathName)
        Assert.Equal("Mesa", Info.IncidentName)
        ' The layer object the opened document made must itself be recorded as the fireline
        ' class's current layer.
        Dim fireline = CType(Layers().First(Function(l) l.Name = "Fireline"), IFeatureLayer)
        Assert.Same(fireline, Info.LayerDict.Values.First(Function(i) i.ClassName = "FireLine").CurrentLayer)

        ' With the fireline as the edit target, the first snap agent must snap to its feature
        ' class and the second must be the anchor snap.
        Guarded(Sub() App.Editor.StartEditing(Info.IncidentWorkspace))
        Try
            Guarded(Sub() App.Editor.SetCurrentLayer(fireline, 0))
            Assert.Same(fireline.FeatureClass, CType(App.Editor.SnapAgents(0), ESRI.ArcGIS.Editor.IFeatureSnapAgent).FeatureClass)
            Assert.IsType(Of ESRI.ArcGIS.Editor.AnchorSnap)(App.Editor.SnapAgents(1))
        Finally
            ' Edits are discarded so that the edit session does not carry into later tests.
            Guarded(Sub() App.Editor.StopEditing(False))
        End Try
    End Sub

    <Fact>
    Public Sub FocusMapChangeFindsTheLayersInTheNewMap()
        Incident("Knoll")
        Dim polygon = Info.LayerDict.Values.First(Function(i) i.ClassName = "FirePolygon")
        Dim first = App.MxDocument.FocusMap
        ' The inserted data frame becomes the focus map and holds none of the incident's layers,
        ' so the polygon entry loses its current layer. Activating the first frame again must find
        ' that layer once more.
        Guarded(Sub() Menu("Insert", "Data Frame"))
        Assert.NotSame(first, App.MxDocument.FocusMap)
        Assert.Null(polygon.CurrentLayer)
        Guarded(Sub() Contents(first, "Activate"))
        Assert.Same(first, App.MxDocument.FocusMap)
        Assert.NotNull(polygon.CurrentLayer)
    End Sub

    <Fact>
    Public Sub SwitchIncidentActivatesTheChosenOne()
        Guarded(AddressOf App.MxDocument.CreateNew)
        Dim alder = Incident("Alder")
        Incident("Birch")
        Assert.Equal("Birch", Info.IncidentName)
        Dim listed As New List(Of String)
        Dim answers As New Dialogs()
        ' The listed names are kept so that both incidents can be checked as offered. Alder is
        ' then chosen over Birch, which was made later and is active.
        answers.Answer("Switch Incidents",
            Sub(f)
                Dim list = Dialogs.Ctl(Of ListBox)(f, "lstIncidentNames")
                listed.AddRange(list.Items.Cast(Of String)())
                list.SelectedItem = "Alder::U1::42"
                Dialogs.Press(f, "cmdChange")
            End Sub)
        Click("cmdSwitchIncident", answers)
        ' The names are sorted before they are compared, because the list's own order is not
        ' asserted.
        Assert.Equal({"Alder::U1::42", "Birch::U1::42"}, listed.OrderBy(Function(s) s))
        Assert.Equal(alder, Info.IncidentWorkspace.PathName)
    End Sub

    <Fact>
    Public Sub RemovingTheActiveIncidentSwitchesToTheOneLeft()
        Guarded(AddressOf App.MxDocument.CreateNew)
        Dim cove = Incident("Cove")
        Incident("Dell")
        ' Removing Dell's group layer, the active incident, must fall back on Cove, the only
        ' incident left in the map.
        Guarded(Sub() Contents(Layers().First(Function(l) l.Name = "Dell::U1::42"), "Remove"))
        Assert.Equal(cove, Info.IncidentWorkspace.PathName)
        Assert.Equal("Cove", Info.IncidentName)
    End Sub

    <Fact>
    Public Sub OpenIncidentBrowsesToTheDatabaseAndLoadsItsLayers()
        Dim gdb = Incident("Ember", True)
        ' Another annotation class, its alias apart from its name, and a history class missing: the
        ' missing one is reported, the rest load, and opening the loaded incident again verifies them.
        Dim ws = CType(New FileGDBWorkspaceFactory().OpenFromFile(gdb, 0), IFeatureWorkspace)
        ' The annotation class gets an alias different from its name, and the layer check below
        ' looks for the alias.
        Dim labels = New FDOGraphicsLayerFactory().CreateAnnotationLayer(ws, ws.OpenFeatureDataset("incident"), "Labels", Nothing, Nothing, Nothing, Nothing, Nothing, False, False, False, True, Nothing, "")
        CType(CType(labels, IFeatureLayer).FeatureClass, IClassSchemaEdit).AlterAliasName("Map Labels")
        ' Only the history class is deleted and AnnoBreaks itself stays, so its entry must still
        ' get a current layer.
        CType(ws.OpenFeatureClass("Hist_AnnoBreaks"), IDataset).Delete()
        Guarded(AddressOf App.MxDocument.CreateNew)
        ' The second pass opens the incident that the first pass already loaded into the map.
        For pass = 1 To 2
            Dim answers As New Dialogs()
            answers.Answer("Open Incident Geodatabase",
                Sub(f)
                    ' Browse opens the personal-geodatabase chooser, which Fill answers with the
                    ' path, before Open is pressed.
                    Dialogs.Press(f, "cmdBrowse")
                    Dialogs.Press(f, "cmdOpen")
                End Sub)
            answers.Answer("Browse Personal GeoDatabases", Sub(f) Fill(f, gdb)).Message("No")
            Click("cmdOpenIncident", answers)
            Assert.Equal(gdb, Info.IncidentWorkspace.PathName)
            Assert.Contains("Ember::U1::42", Layers().Select(Function(l) l.Name))
            ' The annotation layer appears under its alias Map Labels, not under its class name
            ' Labels.
            Assert.Contains("Map Labels", Layers().Select(Function(l) l.Name))
            Assert.NotNull(Info.LayerDict("AnnoBreaks").CurrentLayer)
        Next
    End Sub

    <Fact>
    Public Sub OpenIncidentRefusesAGeodatabaseWithoutIncidentInfo()
        ' A personal geodatabase with no incident table is made in a fresh folder.
        Dim plain = New AccessWorkspaceFactory().Create(NewFolder(), "plain", Nothing, 0).PathName
        Dim answers As New Dialogs()
        answers.Answer("Open Incident Geodatabase",
            Sub(f)
                ' The path is typed straight into the text box, so no browse dialog is involved.
                Dialogs.Ctl(Of TextBox)(f, "txtPath").Text = plain
                Dialogs.Press(f, "cmdOpen")
            End Sub).Message("OK")
        Click("cmdOpenIncident", answers)
        ' Exactly one message box must appear, and it must carry the refusal.
        Assert.Contains("This is not a FIMT incident geodatabase!", answers.Messages.Single())
    End Sub

    <Fact>
    Public Sub EditIncidentStartsAnEditSessionOnTheIncident()
        NewIncident()
        Click("cmdEditIncident", New Dialogs())
        Try
            ' The editor's workspace must be the same object as the active incident's workspace.
            Assert.Same(Info.IncidentWorkspace, App.Editor.EditWorkspace)
        Finally
            Guarded(Sub() App.Editor.StopEditing(False))
        End Try
    End Sub

    <Fact>
    Public Sub StopEditingIncidentSavesTheEditsWhenAskedTo()
        Dim gdb = NewIncident()
        Click("cmdEditIncident", New Dialogs())
        Dim answers As New Dialogs()
        Try
            ' The EMAIL row is deleted inside an editor operation so that the edit session records
            ' it. The queued Yes answers the save prompt from Stop Editing.
            Dim table = CType(Info.IncidentWorkspace, IFeatureWorkspace).OpenTable("FIMT_IncidentInfo")
            Dim filter As New QueryFilter With {.WhereClause = "Property = 'EMAIL'"}
            Guarded(Sub()
                     App.Editor.StartOperation()
                     table.Search(filter, False).NextRow().Delete()
                     App.Editor.StopOperation("Delete")
                 End Sub)
            answers.Message("Yes")
            Click("cmdStopEditIncident", answers)
        Finally
            ' Anything the command left unsaved is discarded, so the file check below sees only
            ' what the command itself saved.
            Guarded(Sub() App.Editor.StopEditing(False))
        End Try
        Assert.Contains("Save Incident edits?", answers.Messages.Single())
        Assert.False(SavedProps(gdb).ContainsKey("EMAIL"))
    End Sub

    <Fact>
    Public Sub IncidentInformationSavesChangesAndRenamesTheGroupLayer()
        Dim gdb = Incident("Fern")
        Dim sites As Integer
        Dim answers As New Dialogs()
        answers.Answer("Incident Information",
            Sub(f)
                ' The declination-site list must already be filled when the form opens.
                sites = Dialogs.Ctl(Of ComboBox)(f, "cbxDeclinationSites").Items.Count
                Dialogs.Ctl(Of TextBox)(f, "txtIncName").Text = "Fern2"
                Dialogs.Ctl(Of TextBox)(f, "txtAgency").Text = "BLM"
                Dialogs.Press(f, "cmdOK")
            End Sub).Message("Yes")
        ' Marking the document dirty first lets the Dirty check below show that the document was
        ' saved during the command.
        App.MxDocument.SetDirty()
        Click("cmdIncidentInfo", answers)
        Assert.True(sites > 0)
        Dim saved = SavedProps(gdb)
        Assert.Equal("Fern2", saved("INCIDENT_NAME"))
        Assert.Equal("BLM", saved("AGENCY"))
        ' The group layer is renamed after the new name and keeps the unit and number.
        Assert.Contains("Fern2::U1::42", Layers().Select(Function(l) l.Name))
        Assert.False(App.MxDocument.Dirty)
        ' A change only in letter case is a change too.
        Click("cmdIncidentInfo", New Dialogs().Answer("Incident Information",
            Sub(f)
                Dialogs.Ctl(Of TextBox)(f, "txtIncName").Text = "FERN2"
                Dialogs.Ctl(Of TextBox)(f, "txtAgency").Text = "blm"
                Dialogs.Press(f, "cmdOK")
            End Sub).Message("No"))
        saved = SavedProps(gdb)
        Assert.Equal({"FERN2", "blm"}, {saved("INCIDENT_NAME"), saved("AGENCY")})
    End Sub

    <Fact>
    Public Sub IncidentInformationShowsTheIncidentsOwnProjection()
        Guarded(AddressOf App.MxDocument.CreateNew)
        Incident("Gulch")
        ' Heath is made in zone 12N (26912) and Gulch is then made active again. The form must
        ' therefore show Gulch's zone 13N, not the projection of the incident made last.
        NewIncident(more:=Sub(f) Dialogs.Ctl(Of TextBox)(f, "txtIncName").Text = "Heath", code:="26912")
        Click("cmdSwitchIncident", New Dialogs().Answer("Switch Incidents",
            Sub(f)
                Dialogs.Ctl(Of ListBox)(f, "lstIncidentNames").SelectedItem = "Gulch::U1::42"
                Dialogs.Press(f, "cmdChange")
            End Sub))
        Dim shown As String = Nothing
        Click("cmdIncidentInfo", New Dialogs().Answer("Incident Information",
            Sub(f)
                shown = Dialogs.Ctl(Of Label)(f, "lblProjection").Text
                Dialogs.Press(f, "cmdCancel")
            End Sub))
        Assert.Equal("NAD_1983_UTM_Zone_13N", shown.Trim())
    End Sub

    <Theory>
    <InlineData(False, False, ".mdb")>
    <InlineData(True, False, ".gdb/gdb.xml")>
    <InlineData(False, True, ".xml")>
    Public Sub ArchiveIncidentZipsTheDatabase(ByVal fileGdb As Boolean, ByVal xml As Boolean, ByVal entryEnd As String)
        ' Each row pairs a database kind and an export choice with the expected zip entry's
        ' ending. A personal geodatabase is zipped as its .mdb, a file geodatabase as the gdb.xml
        ' in its .gdb folder, and the XML export as an .xml file.
        NewIncident(fileGdb)
        Dim folder = NewFolder()
        Dim answers As New Dialogs()
        answers.Answer("Archive Incident",
            Sub(f)
                Dialogs.Ctl(Of TextBox)(f, "txtFile").Text = "backup"
                Dialogs.Ctl(Of RadioButton)(f, If(xml, "radXml", "radDb")).Checked = True
                Dialogs.Press(f, "cmdBrowse")
                Dialogs.Press(f, "cmdOK")
            End Sub)
        answers.Answer("Archive Folder", Sub(f) Fill(f, folder))
        Click("cmdArchiveIncident", answers)
        ' The folder must hold the zip alone, with nothing else left behind by the archive.
        Assert.Equal({"backup.zip"}, Directory.GetFileSystemEntries(folder).Select(Function(p) Path.GetFileName(p)))
        Using zip As New ICSharpCode.SharpZipLib.Zip.ZipFile(Path.Combine(folder, "backup.zip"))
            ' Exactly one entry must end with the expected suffix, and its text must contain the
            ' incident table's name.
            Dim entry = zip.Cast(Of ICSharpCode.SharpZipLib.Zip.ZipEntry)().Single(Function(e) e.Name.EndsWith(entryEnd))
            Using reader As New StreamReader(zip.GetInputStream(entry))
                Assert.Contains("FIMT_IncidentInfo", reader.ReadToEnd())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ShowExtensionLogHandsTheWrittenLogToTheSystem()
        ' The log exists, so ShowLog hands its path to Process.Start. Mono opens no document by
        ' its type (it runs the file itself and is refused), so the command shows its error box.
        Dim answers = New Dialogs().Message("OK")
        Click("cmdShowExtLog", answers)
        ' The error box text begins with the command's title and its error title, and it names the
        ' call that failed.
        Assert.StartsWith("Show Log: Show Log Error", answers.Messages.Single())
        Assert.Contains("Process.Start", answers.Messages.Single())
    End Sub

End Class
