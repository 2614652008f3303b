Imports System.Windows.Forms
Imports ArcMap

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The host stand-in started once for all tests, through its own start-up code, with the add-in
''' beside the tests; the add-in's parts register once per process, as in the host.
''' </summary>
Public Module Session

    Private ReadOnly s_logFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "FIMTExtensionLog.txt")
    Private s_logStart As Long
    Private ReadOnly s_app As New Lazy(Of MxApplication)(
        Function()
            s_logStart = If(IO.File.Exists(s_logFile), New IO.FileInfo(s_logFile).Length, 0)
            Return Host.Start()
        End Function)

    Public ReadOnly Property App As MxApplication
        Get
            Return s_app.Value
        End Get
    End Property

    ''' <summary>The toolbar item of an add-in command or tool, by its class name.</summary>
    Public Function Item(ByVal className As String) As CommandItem
        Return App.Toolbars.SelectMany(Function(t) t.Items).First(Function(i) CStr(i.ID.Value) = "Fimt_" & className)
    End Function

    ''' <summary>
    ''' Clicks the command as its toolbar button does, answering its dialogs as they open; fails
    ''' when a dialog that was to be answered never opened.
    ''' </summary>
    Public Sub Click(ByVal className As String, Optional ByVal dialogs As Dialogs = Nothing)
        Using dialogs
            Poll()
            Dim cmd = Item(className)
            Assert.True(cmd.Command.Enabled, className & " is not enabled")
            cmd.Execute()
            Application.DoEvents()
            If dialogs IsNot Nothing Then
                Assert.Empty(dialogs.Unexpected)
                Assert.True(dialogs.Done, className & ": not every dialog opened")
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Asks every toolbar item whether it is enabled, as the host's window polls them (some
    ''' commands refresh the add-in's edit-session and workspace flags as they answer).
    ''' </summary>
    Public Sub Poll()
        For Each i In App.Toolbars.SelectMany(Function(t) t.Items)
            Try
                Dim unused = i.Command.Enabled
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>What FimtExtension wrote to its log since the host started.</summary>
    Public Function ExtensionLog() As String
        Dim unused = App
        Using stream As New IO.FileStream(s_logFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite), reader As New IO.StreamReader(stream)
            stream.Seek(s_logStart, IO.SeekOrigin.Begin)
            Return reader.ReadToEnd()
        End Using
    End Function

    ''' <summary>
    ''' Creates an incident named Ridge, unit U1, number 42 through New Incident, in a new folder,
    ''' in UTM zone 13N (NAD 1983), its other fields filled by more; returns the geodatabase's path.
    ''' </summary>
    Public Function NewIncident(Optional ByVal fileGdb As Boolean = False, Optional ByVal more As Action(Of Form) = Nothing) As String
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "incident_" & Guid.NewGuid().ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(folder)
        Dim answers As New Dialogs()
        answers.Answer("New Incident",
            Sub(f)
                Dialogs.Ctl(Of TextBox)(f, "txtIncName").Text = "Ridge"
                Dialogs.Ctl(Of TextBox)(f, "txtIncUnitId").Text = "U1"
                Dialogs.Ctl(Of TextBox)(f, "txtIncNumber").Text = "42"
                If more IsNot Nothing Then more(f)
                Dialogs.Ctl(Of ComboBox)(f, "cbxCoordFormat").SelectedIndex = 0
                Dialogs.Ctl(Of RadioButton)(f, If(fileGdb, "radFile", "radAccess")).Checked = True
                Dialogs.Press(f, "cmdProjection")
                Dialogs.Press(f, "cmdBrowse")
                Dialogs.Press(f, "cmdOK")
            End Sub)
        answers.Answer("Spatial Reference Properties", Sub(f) Fill(f, "26913"))
        answers.Answer("Incident Geodatabase Folder", Sub(f) Fill(f, folder))
        Click("cmdNewIncident", answers)
        Return IO.Directory.GetFileSystemEntries(folder).Single()
    End Function

    ''' <summary>Types the value into a plain dialog of the host and clicks OK.</summary>
    Public Sub Fill(ByVal f As Form, ByVal value As String)
        Dialogs.Ctl(Of TextBox)(f, "txtValue").Text = value
        Dialogs.Press(f, "cmdOK")
    End Sub

End Module
