Imports System.Diagnostics
Imports System.Windows.Forms
Imports ArcMap
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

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
            Dim started = Host.Start()
            Call New MainForm(started).Show()
            Return started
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

    ''' <summary>The host's window's toolbar button of an add-in command or tool, by its class name.</summary>
    Public Function ToolbarButton(ByVal className As String) As ToolStripButton
        Return Dialogs.AllControls(App.Window).OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.OfType(Of ToolStripButton)()).First(Function(b) b.Tag Is Item(className))
    End Function

    ''' <summary>Runs the message loop until the condition holds, two seconds at most (the window polls every 300 ms).</summary>
    Public Sub WaitUntil(ByVal condition As Func(Of Boolean))
        Dim waited = Stopwatch.StartNew()
        While Not condition() AndAlso waited.ElapsedMilliseconds < 2000
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' Clicks the command's toolbar button in the host's window, answering its dialogs as they open; fails
    ''' when a dialog that was to be answered never opened.
    ''' </summary>
    Public Sub Click(ByVal className As String, Optional ByVal dialogs As Dialogs = Nothing)
        Poll()
        Assert.True(Item(className).Command.Enabled, className & " is not enabled")
        ClickItem(ToolbarButton(className), className, dialogs)
    End Sub

    ''' <summary>Clicks an item of a menu of the host's window, once enabled, answering its dialogs as they open.</summary>
    Public Sub Menu(ByVal menuText As String, ByVal itemText As String, Optional ByVal dialogs As Dialogs = Nothing)
        Dim menu = App.Window.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().First(Function(m) m.Text = menuText)
        ClickItem(menu.DropDownItems.OfType(Of ToolStripMenuItem)().First(Function(m) m.Text = itemText), itemText, dialogs)
    End Sub

    ' Clicks a button or menu item of the host's window once the window's poll has enabled it.
    Private Sub ClickItem(ByVal item As ToolStripItem, ByVal name As String, ByVal dialogs As Dialogs)
        Using dialogs
            WaitUntil(Function() item.Enabled)
            Assert.True(item.Enabled, name & ": the host's window or its item is disabled")
            item.PerformClick()
            Application.DoEvents()
            If dialogs IsNot Nothing Then
                Assert.Empty(dialogs.Unexpected)
                Assert.True(dialogs.Done, name & ": not every dialog opened")
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Right-clicks the node of the map or layer in the host's table of contents, once the window's
    ''' poll shows it, and clicks the item of its menu.
    ''' </summary>
    Public Sub Contents(ByVal target As Object, ByVal itemText As String)
        Dim tree = Dialogs.AllControls(App.Window).OfType(Of TreeView)().Single()
        Dim nodes As Func(Of TreeNodeCollection, IEnumerable(Of TreeNode)) = Nothing
        nodes = Function(c) c.Cast(Of TreeNode)().SelectMany(Function(n) {n}.Concat(nodes(n.Nodes)))
        WaitUntil(Function() nodes(tree.Nodes).Any(Function(n) n.Tag Is target))
        tree.SelectedNode = nodes(tree.Nodes).First(Function(n) n.Tag Is target)
        tree.ContextMenuStrip.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = itemText).PerformClick()
        Application.DoEvents()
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
    ''' in UTM zone 13N (NAD 1983) or the projection of another factory code, its other fields filled
    ''' by more; returns the geodatabase's path.
    ''' </summary>
    Public Function NewIncident(Optional ByVal fileGdb As Boolean = False, Optional ByVal more As Action(Of Form) = Nothing, Optional ByVal code As String = "26913") As String
        Dim folder = NewFolder()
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
        answers.Answer("Spatial Reference Properties", Sub(f) Fill(f, code))
        answers.Answer("Incident Geodatabase Folder", Sub(f) Fill(f, folder))
        Click("cmdNewIncident", answers)
        Return IO.Directory.GetFileSystemEntries(folder).Single()
    End Function

    ''' <summary>
    ''' Makes an incident alone in the map (the incidents of earlier tests lie on the same ground, so
    ''' they leave it; removing the active one runs Switch Incident, whose dialog is closed unanswered),
    ''' starts editing it with Edit Incident and shows 800 x 600 m from the upper left corner (x0, y1)
    ''' at a metre a pixel in the data view; returns the edit workspace.
    ''' </summary>
    Public Function EditNewIncident(ByVal x0 As Double, ByVal y1 As Double) As IFeatureWorkspace
        Dim map As IMap = App.MxDocument.FocusMap
        Using switch As New Dialogs()
            While map.LayerCount > 0
                map.DeleteLayer(map.Layer(0))
            End While
        End Using
        NewIncident()
        Click("cmdEditIncident")
        Assert.Equal(ESRI.ArcGIS.Editor.esriEditState.esriStateEditing, App.Editor.EditState)
        Assert.NotNull(App.Editor.EditWorkspace)
        Dim t = CType(CType(map, IActiveView).ScreenDisplay.DisplayTransformation, ESRI.ArcGIS.Display.DisplayTransformation)
        t.DeviceWidth = 800 : t.DeviceHeight = 600
        t.BoundsXMin = x0 : t.BoundsXMax = x0 + 800
        t.BoundsYMin = y1 - 600 : t.BoundsYMax = y1
        Return App.Editor.EditWorkspace
    End Function

    ''' <summary>Types the value into a plain dialog of the host and clicks OK.</summary>
    Public Sub Fill(ByVal f As Form, ByVal value As String)
        Dialogs.Ctl(Of TextBox)(f, "txtValue").Text = value
        Dialogs.Press(f, "cmdOK")
    End Sub

    ''' <summary>Sets the form's check box and presses its button.</summary>
    Public Sub Toggle(ByVal f As Form, ByVal box As String, ByVal value As Boolean, ByVal button As String)
        Dialogs.Ctl(Of CheckBox)(f, box).Checked = value
        Dialogs.Press(f, button)
    End Sub

    ''' <summary>A new folder in the temp folder.</summary>
    Public Function NewFolder() As String
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "incident_" & Guid.NewGuid().ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' Runs a host action or a step of a test's setup, failing on any message box or form it opens
    ''' (an error the add-in shows).
    ''' </summary>
    Public Sub Guarded(ByVal action As Action)
        Using watch As New Dialogs()
            action()
            Application.DoEvents()
            Assert.Empty(watch.Unexpected)
        End Using
    End Sub

    ''' <summary>The map's layers (the focus map's by default), those inside group layers too.</summary>
    Public Function Layers(Optional ByVal map As IMap = Nothing) As List(Of ILayer)
        Dim found As New List(Of ILayer)
        Dim all As IEnumLayer = If(map, App.MxDocument.FocusMap).Layers(Nothing, True)
        Dim layer As ILayer = all.Next()
        While layer IsNot Nothing
            found.Add(layer)
            layer = all.Next()
        End While
        Return found
    End Function

    ''' <summary>The rows of a class or table of the workspace.</summary>
    Public Function Rows(ByVal ws As IFeatureWorkspace, ByVal name As String) As List(Of IRow)
        Dim result As New List(Of IRow)
        Dim cursor = ws.OpenTable(name).Search(Nothing, False)
        Dim row = cursor.NextRow()
        While row IsNot Nothing
            result.Add(row)
            row = cursor.NextRow()
        End While
        Return result
    End Function

    Public Function XY(ByVal x As Double, ByVal y As Double) As IPoint
        Dim p As IPoint = New PointClass()
        p.PutCoords(x, y)
        Return p
    End Function

    ''' <summary>A polyline through the points, or the polygon they ring.</summary>
    Public Function Shape(ByVal polygon As Boolean, ParamArray points() As IPoint) As IGeometry
        Dim g As ISegmentCollection = If(polygon, CType(New PolygonClass(), ISegmentCollection), New PolylineClass())
        Dim last = If(polygon, points.Length - 1, points.Length - 2)
        For i = 0 To last
            Dim l As ILine = New LineClass()
            l.PutCoords(points(i), points((i + 1) Mod points.Length))
            g.AddSegment(l)
        Next
        Return CType(g, IGeometry)
    End Function

    ''' <summary>A square polygon of the side, clockwise from its lower left corner.</summary>
    Public Function Square(ByVal x As Double, ByVal y As Double, ByVal side As Double) As IPolygon
        Return CType(Shape(True, XY(x, y), XY(x, y + side), XY(x + side, y + side), XY(x + side, y)), IPolygon)
    End Function

End Module
