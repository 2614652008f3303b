' Stand-in for the host program: its start. Makes the application with a new document and the
' editor, loads the add-in its manifest (Config.esriaddinx beside Fimt.dll) describes, starts the
' add-in's startup object and extensions, creates the commands and tools on its toolbars, raises
' the new-document event and shows the window.
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports ESRI.ArcGIS.Desktop.AddIns
Imports ESRI.ArcGIS.SystemUI

Public Class Host

    <STAThread()>
    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Dim app As MxApplication = Start()
        Application.Run(New MainForm(app))
    End Sub

    ''' <summary>
    ''' Starts the host with the add-in found in the folder (by default the program's own folder):
    ''' the same start-up for the program and for the tests.
    ''' </summary>
    Public Shared Function Start(Optional ByVal addInFolder As String = Nothing) As MxApplication
        If addInFolder Is Nothing Then addInFolder = AppDomain.CurrentDomain.BaseDirectory
        Dim app As New MxApplication()
        Dim manifest As New XmlDocument()
        manifest.Load(Path.Combine(addInFolder, "Config.esriaddinx"))

        Dim addIn As XmlElement = CType(manifest.SelectSingleNode("/ESRIAddInX/AddIn"), XmlElement)
        Dim addInAssembly As Assembly = LoadLibrary(Path.Combine(addInFolder, addIn.GetAttribute("library")))
        Dim ns As String = addIn.GetAttribute("namespace")

        ' The startup object first: the add-in's commands find the application through it.
        Dim startupType As Type = addInAssembly.GetTypes().First(Function(t) t.IsDefined(GetType(StartupObjectAttribute), False))
        CType(Activator.CreateInstance(startupType), AddInEntryPoint).Startup(app)

        Dim arcMap As XmlNode = addIn.SelectSingleNode("ArcMap")
        For Each ext As XmlElement In arcMap.SelectNodes("Extensions/Extension")
            Try
                Dim extension As Extension = CType(CreatePart(addInAssembly, ns, ext.GetAttribute("class")), Extension)
                extension.Startup(ext.GetAttribute("id"))
            Catch ex As Exception
                Report("Extension " & ext.GetAttribute("id"), ex)
            End Try
        Next

        Dim classes As New Dictionary(Of String, String)
        For Each cmd As XmlElement In arcMap.SelectNodes("Commands/*")
            classes(cmd.GetAttribute("id")) = cmd.GetAttribute("class")
        Next
        Dim items As New Dictionary(Of String, CommandItem)
        For Each bar As XmlElement In arcMap.SelectNodes("Toolbars/Toolbar")
            Dim toolbar As New Toolbar With {.ID = bar.GetAttribute("id"), .Caption = bar.GetAttribute("caption")}
            For Each ref As XmlElement In bar.SelectNodes("Items/*")
                Dim id As String = ref.GetAttribute("refID")
                Dim item As CommandItem = Nothing
                If Not items.TryGetValue(id, item) Then
                    Try
                        Dim command As ICommand = CType(CreatePart(addInAssembly, ns, classes(id)), ICommand)
                        command.OnCreate(app)
                        item = New CommandItem(app, id, command)
                        items(id) = item
                        app.MxDocument.HostCommandBars.Add(item)
                    Catch ex As Exception
                        Report("Command " & id, ex)
                        Continue For
                    End Try
                End If
                toolbar.Items.Add(item)
            Next
            app.Toolbars.Add(toolbar)
        Next

        app.MxDocument.RaiseNewDocument()
        Return app
    End Function

    ''' <summary>The add-in's assembly: the one already loaded under its name, else the file.</summary>
    Private Shared Function LoadLibrary(ByVal file As String) As Assembly
        Dim name As String = Path.GetFileNameWithoutExtension(file)
        For Each a In AppDomain.CurrentDomain.GetAssemblies()
            If String.Equals(a.GetName().Name, name, StringComparison.OrdinalIgnoreCase) Then Return a
        Next
        Return Assembly.LoadFrom(file)
    End Function

    Private Shared Function CreatePart(ByVal addInAssembly As Assembly, ByVal ns As String, ByVal className As String) As Object
        Dim t As Type = addInAssembly.GetType(ns & "." & className, True)
        Return Activator.CreateInstance(t)
    End Function

    ''' <summary>A part that fails to load is left out, as the host does, and the failure is told on the error output.</summary>
    Private Shared Sub Report(ByVal part As String, ByVal ex As Exception)
        Dim inner As Exception = If(TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing, ex.InnerException, ex)
        Console.Error.WriteLine(part & " failed to load: " & inner.ToString())
    End Sub

End Class
