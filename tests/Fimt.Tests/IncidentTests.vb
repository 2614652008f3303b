Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geodatabase

''' <summary>The incident jobs, run from the host's toolbar.</summary>
Public Class IncidentTests

    <Fact>
    Public Sub NewIncidentWritesTheDatabaseAndAddsItsLayers()
        Dim path = NewIncident()
        Assert.EndsWith(".mdb", path)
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
        Assert.Contains("Ridge::U1::42", names)
    End Sub

End Class
