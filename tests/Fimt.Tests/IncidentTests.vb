Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase

''' <summary>The incident jobs, run from the host's toolbar.</summary>
Public Class IncidentTests

    <Fact>
    Public Sub NewIncidentWritesTheDatabaseAndAddsItsLayers()
        ' The host's start sets the add-in's resource folder, so it comes first.
        Dim unused = App
        ' Both remembered-choice files are removed, so the values checked at the end come from
        ' this creation alone.
        Dim lastSr = Fimt.modResources.ResourceFolder & "LastSpatialRef.txt"
        Dim lastFormat = Fimt.modResources.ResourceFolder & "LastCoordFormat.txt"
        IO.File.Delete(lastSr)
        IO.File.Delete(lastFormat)
        Dim path = NewIncident()
        Assert.EndsWith(".mdb", path)
        ' The incident table holds one row per property, and the rows are gathered into a
        ' dictionary keyed by Property.
        Dim ws As IFeatureWorkspace = New AccessWorkspaceFactory().OpenFromFile(path, 0)
        Dim rows = ws.OpenTable("FIMT_IncidentInfo").Search(Nothing, False)
        Dim values As New Dictionary(Of String, String)
        Dim row = rows.NextRow()
        While row IsNot Nothing
            values(CStr(row.Value(row.Fields.FindField("Property")))) = CStr(row.Value(row.Fields.FindField("Prop_Value")))
            row = rows.NextRow()
        End While
        Assert.Equal("Ridge", values("INCIDENT_NAME"))
        Assert.Equal("42", values("INCIDENT_NUMBER"))
        Assert.Equal("U1", values("INCIDENT_UNIT_ID"))
        Dim map As IMap = App.MxDocument.FocusMap
        Dim names = Enumerable.Range(0, map.LayerCount).Select(Function(i) map.Layer(i).Name)
        ' The group layer is named name::unit::number.
        Assert.Contains("Ridge::U1::42", names)
        ' With the remembered files gone, the creation writes back spatial reference code 26913
        ' and coordinate format 0.
        Assert.Equal("26913", IO.File.ReadAllText(lastSr))
        Assert.Equal("0", IO.File.ReadAllText(lastFormat))
        ' The host's window takes clicks again after the dialog's OK: a second command runs from its button.
        Click("cmdEditIncident")
        Assert.True(App.Window.Enabled)
        Assert.Equal(ESRI.ArcGIS.Editor.esriEditState.esriStateEditing, App.Editor.EditState)
        ' The edit session started by the second command is discarded.
        App.Editor.StopEditing(False)
    End Sub

    <Fact>
    Public Sub NewIncidentRefusesAnEmptyRequiredField()
        Dim answers As New Dialogs()
        answers.Answer("New Incident",
            Sub(f)
                Dialogs.Ctl(Of Windows.Forms.TextBox)(f, "txtIncName").Text = ""
                Dialogs.Ctl(Of Windows.Forms.TextBox)(f, "txtIncUnitId").Text = "U1"
                Dialogs.Ctl(Of Windows.Forms.TextBox)(f, "txtIncNumber").Text = "42"
                ' With the name empty, OK shows the first message and leaves the form open, so
                ' Cancel then closes it with the second message. The two OK answers are used in
                ' that order.
                Dialogs.Press(f, "cmdOK")
                Dialogs.Press(f, "cmdCancel")
            End Sub).Message("OK").Message("OK")
        Click("cmdNewIncident", answers)
        Assert.Contains("Please enter an Incident Name.", answers.Messages(0))
        Assert.Contains("Incident Creation Cancelled!", answers.Messages(1))
    End Sub

End Class
