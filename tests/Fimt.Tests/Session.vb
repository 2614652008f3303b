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
            Dim cmd = Item(className)
            Assert.True(cmd.Command.Enabled, className & " is not enabled")
            cmd.Execute()
            Application.DoEvents()
            If dialogs IsNot Nothing Then Assert.True(dialogs.Done, className & ": not every dialog opened")
        End Using
    End Sub

    ''' <summary>What FimtExtension wrote to its log since the host started.</summary>
    Public Function ExtensionLog() As String
        Dim unused = App
        Using stream As New IO.FileStream(s_logFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite), reader As New IO.StreamReader(stream)
            stream.Seek(s_logStart, IO.SeekOrigin.Begin)
            Return reader.ReadToEnd()
        End Using
    End Function

End Module
