' Stand-in for the host program: the application window. A toolbar per toolbar of the add-in's
' manifest (each button shows its command's caption, its enabled and checked state polled; a
' click runs the command or makes the tool current), the host's own File, Editor, View and Insert
' menus and Tools toolbar (Select Features, Full Extent), the table of contents, the map view and the
' status bar.
Imports System.Text.RegularExpressions
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Public Class MainForm
    Inherits Form

    Private ReadOnly m_app As MxApplication
    Private ReadOnly m_view As MapView
    Private ReadOnly m_contents As New TreeView() With {.Dock = DockStyle.Left, .Width = 240, .HideSelection = False}
    Private m_contentsShown As String
    Private ReadOnly m_buttons As New List(Of ToolStripButton)
    Private ReadOnly m_status As New ToolStripStatusLabel()
    Private ReadOnly m_progress As New ToolStripProgressBar()
    Private ReadOnly m_timer As New Timer()
    Private ReadOnly m_startEditing As New ToolStripMenuItem("Start Editing")
    Private ReadOnly m_saveEdits As New ToolStripMenuItem("Save Edits")
    Private ReadOnly m_stopEditing As New ToolStripMenuItem("Stop Editing")
    Private ReadOnly m_move As New ToolStripMenuItem("Move...")
    Private ReadOnly m_delete As New ToolStripMenuItem("Delete")
    Private ReadOnly m_dataView As New ToolStripMenuItem("Data View")
    Private ReadOnly m_layoutView As New ToolStripMenuItem("Layout View")

    Public Sub New(ByVal application As MxApplication)
        m_app = application
        m_app.Window = Me
        Text = m_app.MxDocument.Title & " - ArcMap"
        Size = New Size(1200, 800)
        KeyPreview = False

        m_view = New MapView(m_app) With {.Dock = DockStyle.Fill}
        Controls.Add(m_view)
        Dim contentsMenu As New ContextMenuStrip()
        Dim activate As ToolStripItem = contentsMenu.Items.Add("Activate", Nothing, AddressOf Activate_Click)
        Dim remove As ToolStripItem = contentsMenu.Items.Add("Remove", Nothing, AddressOf Remove_Click)
        AddHandler contentsMenu.Opening,
            Sub()
                ' Mono opens the menu before the right-click selects its node.
                Dim under As TreeNode = m_contents.GetNodeAt(m_contents.PointToClient(Cursor.Position))
                If under IsNot Nothing Then m_contents.SelectedNode = under
                activate.Enabled = TypeOf m_contents.SelectedNode?.Tag Is IMap
                remove.Enabled = TypeOf m_contents.SelectedNode?.Tag Is ILayer
            End Sub
        m_contents.ContextMenuStrip = contentsMenu
        Controls.Add(m_contents)

        ' Toolbars: the add-in's, then the host's own Tools toolbar; the last added docks topmost.
        Dim bars As New List(Of ToolStrip)
        For Each toolbar In m_app.Toolbars
            bars.Add(MakeToolStrip(toolbar.Caption, toolbar.Items))
        Next
        Dim hostItems As New List(Of CommandItem)
        For Each id In {SelectFeaturesTool.ID, FullExtentCommand.ID}
            hostItems.Add(CType(m_app.MxDocument.CommandBars.Find(id), CommandItem))
        Next
        bars.Add(MakeToolStrip("Tools", hostItems))
        bars.Reverse()
        For Each bar In bars
            Controls.Add(bar)
        Next

        Dim menu As New MenuStrip()
        Dim fileMenu As New ToolStripMenuItem("File")
        fileMenu.DropDownItems.Add("New", Nothing, Sub() Run(AddressOf m_app.MxDocument.CreateNew))
        fileMenu.DropDownItems.Add("Open...", Nothing, AddressOf Open_Click)
        fileMenu.DropDownItems.Add("Add Data...", Nothing, AddressOf AddData_Click)
        Dim editorMenu As New ToolStripMenuItem("Editor")
        editorMenu.DropDownItems.AddRange({m_startEditing, m_saveEdits, m_stopEditing, m_move, m_delete})
        AddHandler m_move.Click, AddressOf Move_Click
        AddHandler m_delete.Click, AddressOf Delete_Click
        AddHandler m_startEditing.Click, AddressOf StartEditing_Click
        AddHandler m_saveEdits.Click, Sub() Run(Sub() m_app.Editor.SaveEdits())
        AddHandler m_stopEditing.Click, AddressOf StopEditing_Click
        Dim viewMenu As New ToolStripMenuItem("View")
        viewMenu.DropDownItems.AddRange({m_dataView, m_layoutView})
        AddHandler m_dataView.Click, Sub() Run(Sub() m_app.MxDocument.ActiveView = CType(m_app.MxDocument.FocusMap, IActiveView))
        AddHandler m_layoutView.Click, Sub() Run(Sub() m_app.MxDocument.ActiveView = CType(m_app.MxDocument.PageLayout, IActiveView))
        Dim insertMenu As New ToolStripMenuItem("Insert")
        insertMenu.DropDownItems.Add("Data Frame", Nothing, Sub() Run(AddressOf m_app.MxDocument.InsertDataFrame))
        menu.Items.AddRange({fileMenu, editorMenu, viewMenu, insertMenu})
        Controls.Add(menu)
        MainMenuStrip = menu

        Dim status As New StatusStrip()
        m_progress.Visible = False
        status.Items.AddRange({m_status, m_progress})
        Controls.Add(status)

        AddHandler m_app.Changed, Sub() m_view.Invalidate()
        AddHandler m_app.HostStatusBar.Changed, AddressOf StatusChanged
        m_timer.Interval = 300
        AddHandler m_timer.Tick, AddressOf PollCommands
        m_timer.Start()
    End Sub

    Private Function MakeToolStrip(ByVal caption As String, ByVal items As IEnumerable(Of CommandItem)) As ToolStrip
        Dim strip As New ToolStrip() With {.Text = caption, .Dock = DockStyle.Top, .LayoutStyle = ToolStripLayoutStyle.Flow}
        strip.Items.Add(New ToolStripLabel(caption & ":") With {.Font = New Font(strip.Font, FontStyle.Bold)})
        For Each item In items
            Dim button As New ToolStripButton(item.Caption) With {.Tag = item, .ToolTipText = item.Command.Tooltip, .DisplayStyle = ToolStripItemDisplayStyle.Text}
            AddHandler button.Click, AddressOf Button_Click
            strip.Items.Add(button)
            m_buttons.Add(button)
        Next
        Return strip
    End Function

    Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As CommandItem = CType(CType(sender, ToolStripButton).Tag, CommandItem)
        Run(AddressOf item.Execute)
        PollCommands(Nothing, EventArgs.Empty)
    End Sub

    Private Sub Open_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using dialog As New OpenFileDialog With {.Filter = "ArcMap Documents (*.mxd)|*.mxd"}
            If dialog.ShowDialog(Me) = DialogResult.OK Then Run(Sub() m_app.MxDocument.Open(dialog.FileName))
        End Using
    End Sub

    ''' <summary>
    ''' File, Add Data: a shapefile (.shp) or a feature class of a personal (.mdb) or file (.gdb)
    ''' geodatabase, by its path, added to the focus map as a feature layer (the map raises ItemAdded).
    ''' </summary>
    Private Sub AddData_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim dialog As IGxDialog = New GxDialog With {.Title = "Add Data", .ButtonCaption = "Add"}
        Dim picked As IEnumGxObject = Nothing
        If Not dialog.DoModalOpen(0, picked) Then Exit Sub
        Run(Sub() AddData(picked.Next().FullName))
    End Sub

    Private Sub AddData(ByVal path As String)
        Dim gdb = Regex.Match(path, "^(.+?\.(mdb|gdb))[\\/](?:.+[\\/])?([^\\/]+)$", RegexOptions.IgnoreCase)
        Dim featureClass As IFeatureClass
        If gdb.Success Then
            Dim factory As IWorkspaceFactory = If(gdb.Groups(2).Value.ToLower() = "mdb", New AccessWorkspaceFactory(), CType(New FileGDBWorkspaceFactory(), IWorkspaceFactory))
            featureClass = CType(factory.OpenFromFile(gdb.Groups(1).Value, 0), IFeatureWorkspace).OpenFeatureClass(gdb.Groups(3).Value)
        Else
            Dim folder As IWorkspace = New ShapefileWorkspaceFactory().OpenFromFile(IO.Path.GetDirectoryName(path), 0)
            featureClass = CType(folder, IFeatureWorkspace).OpenFeatureClass(IO.Path.GetFileNameWithoutExtension(path))
        End If
        Dim layer As IFeatureLayer = New FeatureLayerClass()
        layer.FeatureClass = featureClass
        layer.Name = featureClass.AliasName
        m_app.MxDocument.FocusMap.AddLayer(layer)
    End Sub

    ''' <summary>Runs a host action; an exception that escapes is shown, as the host shows it.</summary>
    Private Sub Run(ByVal action As Action)
        Try
            action()
        Catch ex As Exception
            MessageBox.Show(Me, ex.ToString(), "ArcMap", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        m_view.Invalidate()
    End Sub

    ''' <summary>The buttons' enabled and checked state, from their commands.</summary>
    Private Sub PollCommands(ByVal sender As Object, ByVal e As EventArgs)
        EnableForms()
        ShowContents()
        m_view.RedrawIfMoved()
        For Each button In m_buttons
            Dim item As CommandItem = CType(button.Tag, CommandItem)
            Dim enabled As Boolean, isChecked As Boolean
            Try
                enabled = item.Command.Enabled
                isChecked = item.Command.Checked OrElse m_app.CurrentTool Is item
            Catch ex As Exception
                enabled = False
            End Try
            If button.Enabled <> enabled Then button.Enabled = enabled
            If button.Checked <> isChecked Then button.Checked = isChecked
            Dim caption As String = item.Caption
            If button.Text <> caption Then button.Text = caption
        Next
        Dim editing As Boolean = m_app.Editor.EditState = esriEditState.esriStateEditing
        m_startEditing.Enabled = Not editing
        m_saveEdits.Enabled = editing
        m_stopEditing.Enabled = editing
        m_move.Enabled = editing
        m_delete.Enabled = editing
        m_dataView.Checked = Not m_app.MxDocument.IsLayoutView
        m_layoutView.Checked = m_app.MxDocument.IsLayoutView
        Text = m_app.MxDocument.Title & If(editing, " [editing]", "") & " - ArcMap"
    End Sub

    ''' <summary>
    ''' The table of contents: the document's data frames, the active one in bold, each with its
    ''' layers and group layers; built again when they change.
    ''' </summary>
    Private Sub ShowContents()
        Dim doc As MxDocument = m_app.MxDocument
        Dim frames As New List(Of TreeNode)
        Dim key As New Text.StringBuilder()
        For i As Integer = 0 To doc.Maps.Count - 1
            Dim map As IMap = doc.Maps.Item(i)
            Dim frame As New TreeNode(map.Name) With {.Tag = map}
            If map Is doc.FocusMap Then frame.NodeFont = New Font(m_contents.Font, FontStyle.Bold)
            key.Append(Runtime.CompilerServices.RuntimeHelpers.GetHashCode(map)).Append(map Is doc.FocusMap).Append(map.Name)
            For j As Integer = 0 To map.LayerCount - 1
                frame.Nodes.Add(LayerNode(map.Layer(j), key))
            Next
            frames.Add(frame)
        Next
        If key.ToString() = m_contentsShown Then Exit Sub
        m_contentsShown = key.ToString()
        m_contents.BeginUpdate()
        m_contents.Nodes.Clear()
        m_contents.Nodes.AddRange(frames.ToArray())
        m_contents.ExpandAll()
        If frames.Count > 0 Then frames(0).EnsureVisible()
        m_contents.EndUpdate()
    End Sub

    Private Shared Function LayerNode(ByVal layer As ILayer, ByVal key As Text.StringBuilder) As TreeNode
        Dim node As New TreeNode(layer.Name) With {.Tag = layer}
        key.Append("(").Append(Runtime.CompilerServices.RuntimeHelpers.GetHashCode(layer)).Append(layer.Name)
        Dim group As ICompositeLayer = TryCast(layer, ICompositeLayer)
        If group IsNot Nothing Then
            For i As Integer = 0 To group.Count - 1
                node.Nodes.Add(LayerNode(group.Layer(i), key))
            Next
        End If
        key.Append(")")
        Return node
    End Function

    ''' <summary>Activate on a data frame: it becomes the document's focus map.</summary>
    Private Sub Activate_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim map As IMap = TryCast(m_contents.SelectedNode?.Tag, IMap)
        If map IsNot Nothing Then Run(Sub() m_app.MxDocument.FocusMap = map)
        m_app.RefreshWindow()
    End Sub

    ''' <summary>Remove on a layer or group layer: its data frame deletes it (ItemDeleted).</summary>
    Private Sub Remove_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim node As TreeNode = m_contents.SelectedNode
        Dim layer As ILayer = TryCast(node?.Tag, ILayer)
        If layer Is Nothing Then Exit Sub
        Do While node.Parent IsNot Nothing
            node = node.Parent
        Loop
        Run(Sub() CType(node.Tag, IMap).DeleteLayer(layer))
    End Sub

    ''' <summary>
    ''' Mono enables the forms that a modal dialog disabled again only when the dialog closes, not
    ''' when it is hidden (as the add-in's dialogs end); the host re-enables them on either. Once no
    ''' visible modal dialog is enabled, the topmost one is enabled again, else every visible form.
    ''' </summary>
    Private Shared Sub EnableForms()
        Dim shown As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
        Dim dialogs As List(Of Form) = shown.Where(Function(f) f.Modal).ToList()
        If dialogs.Any(Function(f) f.Enabled) Then Exit Sub
        If dialogs.Count > 0 Then shown = {dialogs.Last()}.ToList()
        For Each f In shown
            If Not f.Enabled Then f.Enabled = True
        Next
    End Sub

    Private Sub StatusChanged(ByVal sender As Object, ByVal e As EventArgs)
        m_status.Text = m_app.HostStatusBar.Message(0)
        Dim bar As StepProgressor = m_app.HostStatusBar.StepProgress
        m_progress.Visible = bar.Visible
        If bar.Visible Then
            m_progress.Minimum = bar.MinRange
            m_progress.Maximum = Math.Max(bar.MaxRange, bar.MinRange + 1)
            m_progress.Value = Math.Max(m_progress.Minimum, Math.Min(m_progress.Maximum, bar.Position))
        End If
    End Sub

    ''' <summary>Start Editing: the workspace of the focus map's first editable layer.</summary>
    Private Sub StartEditing_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim workspace As IWorkspace = Nothing
        For Each layer In MapView.FeatureLayers(m_app.MxDocument.FocusMap)
            Dim ds As IDataset = TryCast(layer.FeatureClass, IDataset)
            If ds IsNot Nothing AndAlso TypeOf ds.Workspace Is IWorkspaceEdit Then
                workspace = ds.Workspace
                Exit For
            End If
        Next
        If workspace Is Nothing Then
            MessageBox.Show(Me, "There is no editable layer in the map.", "Start Editing")
            Exit Sub
        End If
        Run(Sub() m_app.Editor.StartEditing(workspace))
    End Sub

    Private Sub StopEditing_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim save As Boolean = False
        If m_app.Editor.HasEdits() Then
            Select Case MessageBox.Show(Me, "Do you want to save your edits?", "Stop Editing", MessageBoxButtons.YesNoCancel)
                Case DialogResult.Cancel : Exit Sub
                Case DialogResult.Yes : save = True
            End Select
        End If
        Run(Sub() m_app.Editor.StopEditing(save))
    End Sub

    ''' <summary>Editor, Move...: the selected features moved by the delta x, y typed (map units).</summary>
    Private Sub Move_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim delta As String = PlainDialog.Ask("Move", "Delta x, y:", "0, 0", "OK")
        If delta Is Nothing Then Exit Sub
        Dim d() As String = delta.Split({","c, " "c}, StringSplitOptions.RemoveEmptyEntries)
        Run(Sub() EditSelection("Move",
            Sub(f)
                Dim shape As IGeometry = f.ShapeCopy
                CType(shape, ITransform2D).Move(Val(d(0)), Val(d(1)))
                f.Shape = shape
                f.Store()
            End Sub))
    End Sub

    ''' <summary>Editor, Delete: the selected features deleted; the selection is then empty.</summary>
    Private Sub Delete_Click(ByVal sender As Object, ByVal e As EventArgs)
        Run(Sub()
                EditSelection("Delete", Sub(f) f.Delete())
                m_app.MxDocument.FocusMap.ClearSelection()
                m_app.Editor.SelectionChanged()
            End Sub)
    End Sub

    ''' <summary>
    ''' The editor's edit of its selection (Move, Delete): each selected feature of the edit
    ''' workspace edited in one edit operation, whose stores and deletes raise the editor's
    ''' OnChangeFeature and OnDeleteFeature.
    ''' </summary>
    Private Sub EditSelection(ByVal operation As String, ByVal edit As Action(Of IFeature))
        Dim features As New List(Of IFeature)
        Dim selection As IEnumFeature = m_app.Editor.EditSelection
        Dim feature As IFeature = selection.Next()
        Do While feature IsNot Nothing
            features.Add(feature)
            feature = selection.Next()
        Loop
        m_app.Editor.StartOperation()
        features.ForEach(edit)
        m_app.Editor.StopOperation(operation)
    End Sub

End Class
