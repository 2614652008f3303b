' A dialog that gathers settings for archiving a geodatabase: destination folder, file name,
' whether to compact, and archive type. The caller can set GdbFileName and Workspace, show the
' form, and then read Cancelled, Path, FileName, Compact and ArchiveType after OK or Cancel hides
' it. isCancelled starts True at Load, so only OK yields a non-cancelled result.
Imports ESRI.ArcGIS.Geodatabase


Friend Class frmArchiveIncident

    ''' <summary>
    ''' Set True at Load and changed only by the two button handlers, so any other way of dismissing
    ''' the form reports Cancelled.
    ''' </summary>
    Dim isCancelled As Boolean
    Dim pWS As Workspace

    ''' <summary>
    ''' The form has no control box, but Alt+F4 still closes it, and that reads as Cancel. Hide
    ''' rather than Close keeps the instance alive so the caller can still read Path, FileName,
    ''' Compact and ArchiveType afterwards.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        isCancelled = True
        Me.Hide()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        isCancelled = False
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Picks the folder the archive is written to; cancelling keeps the path shown.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            Dim pEnumGx As ESRI.ArcGIS.Catalog.IEnumGxObject = Nothing
            Dim pDialog As ESRI.ArcGIS.CatalogUI.IGxDialog = New ESRI.ArcGIS.CatalogUI.GxDialog
            With pDialog
                .ObjectFilter = New ESRI.ArcGIS.CatalogUI.GxFilterBasicTypes
                .AllowMultiSelect = False
                .Title = "Archive Folder"
                .ButtonCaption = "Select"
            End With
            ' DoModalOpen returns True only when the user confirms. With multi-select off, the
            ' first Next item is the one chosen folder.
            If pDialog.DoModalOpen(0, pEnumGx) Then
                txtPath.Text = pEnumGx.Next().FullName
            End If
        Catch ex As Exception
            ' A failure in the catalog dialog is logged and leaves txtPath as it was.
            LogError(ex.ToString)
        End Try
    End Sub
    Private Sub radDb_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles radDb.CheckedChanged
        ' eventSender is used late-bound as the radio button. Clearing the other button fires its
        ' handler with Checked False, which does nothing, so the pair cannot loop.
        If eventSender.Checked Then
            radXml.Checked = False
        End If
    End Sub
    Private Sub radXml_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles radXml.CheckedChanged
        If eventSender.Checked Then
            radDb.Checked = False
        End If
    End Sub
    Private Sub frmCompactDb_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        isCancelled = True
        chkCompact.CheckState = Windows.Forms.CheckState.Checked
        radDb.Checked = True
        radXml.Checked = False
        ' The user cannot type a path; it comes from the Load default or the browse dialog.
        txtPath.Enabled = False
        ' Personal is the user's Documents folder. If its ArcGIS subfolder is missing, txtPath
        ' keeps its existing text.
        Dim pSystemPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
        Dim pSystemDir As String = pSystemPath & "\ArcGIS"
        If System.IO.Directory.Exists(pSystemDir) Then
            txtPath.Text = pSystemDir
        End If
    End Sub
    Friend ReadOnly Property Path() As String
        Get
            Path = txtPath.Text
        End Get
    End Property
    Friend ReadOnly Property FileName() As String
        Get
            FileName = txtFile.Text
        End Get
    End Property
    Friend ReadOnly Property Compact() As Boolean
        Get
            If chkCompact.CheckState = Windows.Forms.CheckState.Checked Then
                Compact = True
            Else : Compact = False
            End If
        End Get
    End Property
    Friend ReadOnly Property ArchiveType() As String
        Get
            ' Anything other than radXml being checked, including neither button checked, yields
            ' "normal".
            If radXml.Checked = True Then
                ArchiveType = "xml"
            Else
                ArchiveType = "normal"
            End If
        End Get
    End Property
    Friend ReadOnly Property Cancelled() As Boolean
        Get
            Cancelled = isCancelled
        End Get
    End Property
    Friend WriteOnly Property Workspace() As Workspace
        Set(ByVal value As Workspace)
            pWS = value
        End Set
    End Property
    Friend WriteOnly Property GdbFileName() As String
        Set(ByVal value As String)
            ' Setting this overwrites any edit the user made, and FileName reads back whatever the
            ' box holds.
            txtFile.Text = value
        End Set
    End Property
End Class
