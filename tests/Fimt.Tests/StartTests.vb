Imports System.Windows.Forms
Imports ESRI.ArcGIS.SystemUI

''' <summary>The program's start: the add-in loaded by the host stand-in.</summary>
Public Class StartTests

    <Fact>
    Public Sub StartLoadsEveryCommandAndToolAndRunsTheExtension()
        ' Collects the command type name of every toolbar item, keeping duplicates, so the count
        ' check below uses Distinct.
        Dim onBars = App.Toolbars.SelectMany(Function(t) t.Items).Select(Function(i) i.Command.GetType().Name).ToList()
        Dim inAddIn = GetType(Fimt.FimtExtension).Assembly.GetTypes().Where(Function(t) GetType(ICommand).IsAssignableFrom(t) AndAlso Not t.IsAbstract).Select(Function(t) t.Name)
        ' Except leaves any concrete ICommand type in the add-in that no toolbar item uses, so an
        ' empty result means every one is placed.
        Assert.Empty(inAddIn.Except(onBars))
        Assert.Equal(54, onBars.Distinct().Count())
        Assert.Contains("IExtension Startup()", ExtensionLog())
        ' The extension log must record startup but no missing-source entry.
        Assert.DoesNotContain("CheckForFIMTSource - Missing", ExtensionLog())
        Assert.NotNull(ESRI.ArcGIS.Desktop.AddIns.AddIn.FromID(Of Fimt.UpdatePerimeterExtension)("Fimt_UpdatePerimeterExtension"))
    End Sub

    <Fact>
    Public Sub NewIncidentOpensItsDialog()
        Dim answers As New Dialogs()
        ' The New Incident answer presses cmdCancel, so the dialog closes without creating
        ' anything.
        answers.Answer("New Incident", Sub(f) Dialogs.Press(f, "cmdCancel")).Message("OK")
        Click("cmdNewIncident", answers)
    End Sub

End Class
