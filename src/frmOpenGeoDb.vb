Imports System
Imports System.IO
Imports System.Type
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Works as a modal dialog that hides instead of closing, so the caller can still read Path and
''' Cancelled afterwards.
''' </summary>
Friend Class frmOpenGeoDb

    ''' <summary>
    ''' True after Cancel or a user close, and False after a successful Open.
    ''' </summary>
    Dim IncCancelled As Boolean
    ''' <summary>
    ''' Set only when the path passes the workspace check. A rejected path leaves the earlier value
    ''' in place.
    ''' </summary>
    Dim mPath As String

    Friend ReadOnly Property Path() As String
        Get
            Path = mPath
        End Get
    End Property

    Friend ReadOnly Property Cancelled() As Boolean
        Get
            Cancelled = IncCancelled
        End Get
    End Property

    ''' <summary>
    ''' Keeps the dialog open on any rejection. It hides only when the Access or file geodatabase
    ''' factory accepts the path.
    ''' </summary>
    Private Sub cmdOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpen.Click

        Try
            Dim curFile As FileInfo
            Dim curFolder As DirectoryInfo
            Dim pType As Type
            Dim pWorkspaceFactory As IWorkspaceFactory
            Dim pWSFactory2 As IWorkspaceFactory
            Dim bIsAccdb, bIsGDB As Boolean

            ' A personal geodatabase is a single file and a file geodatabase is a folder, so the
            ' path is tested both ways.
            curFile = New FileInfo(txtPath.Text)
            curFolder = New DirectoryInfo(txtPath.Text)
            Dim bExists As Boolean
            bExists = False
            If curFile.Exists Then
                bExists = True
            End If
            If curFolder.Exists Then
                bExists = True
            End If

            'If file exists then do the following
            If bExists Then
                ' Both factories are created by ProgID and both get asked, so either kind of
                ' workspace is accepted.
                pType = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory").GetType()
                Dim pType2 As Type
                pType2 = CreateObject("esriDataSourcesGDB.FileGDBWorkspaceFactory").GetType()
                pWorkspaceFactory = Activator.CreateInstance(pType)
                pWSFactory2 = CType(Activator.CreateInstance(pType2), IWorkspaceFactory)
                bIsAccdb = pWorkspaceFactory.IsWorkspace(txtPath.Text)
                bIsGDB = pWSFactory2.IsWorkspace(txtPath.Text)
                If bIsAccdb Or bIsGDB Then
                    mPath = txtPath.Text
                    IncCancelled = False
                    ' Hide keeps this instance alive so Path can be read once ShowDialog returns.
                    Me.Hide()
                Else
                    MsgBox("Path is not a Personal Geodatabase", MsgBoxStyle.Critical, "Open Incident")
                End If
            Else
                'file does not exist
                MsgBox("Path does not exist", MsgBoxStyle.Critical, "Open Incident")
            End If

            pWorkspaceFactory = Nothing
            pWSFactory2 = Nothing

        Catch ex As Exception
            ' Errors are only logged. The dialog stays open and Cancelled is unchanged.
            modCom_Extension.LogError(ex.ToString)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        'Set the cancelled flag
        IncCancelled = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' txtPath is disabled in the designer, so this is the only way the path text changes.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click

        Try
            Dim pGxObjectFilter As IGxObjectFilter
            Dim pGxDialog As IGxDialog
            Dim pGxObjectFilterColl As IGxObjectFilterCollection
            Dim pEnumObjects As IEnumGxObject

            pEnumObjects = Nothing

            'Create the filter and the dialog
            pGxObjectFilter = New GxFilterPersonalGeodatabases
            pGxDialog = New GxDialog

            'Use the IGxObjectFilterCollection interface of the GxDialog 
            'to add the filter to the dialog
            pGxObjectFilterColl = CType(pGxDialog, IGxObjectFilterCollection)
            With pGxObjectFilterColl
                .AddFilter(pGxObjectFilter, True)
            End With

            'Set additional properties of the GxDialog
            With pGxDialog
                .Title = "Browse Personal GeoDatabases"

                'if the user does not hit the OK button, return Nothing
                If .DoModalOpen(0, pEnumObjects) = False Then
                    ' A cancelled browse leaves the previous path text as it was.
                    Exit Sub
                End If
            End With

            'return the selected file name
            txtPath.Text = pEnumObjects.Next.FullName

        Catch ex As Exception
            modCom_Extension.LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Only a user close of the shown dialog counts as a cancel. Other close reasons, and the end
    ''' of the dialog hidden by Open (which some runtimes report as UserClosing), leave the flag alone.
    ''' </summary>
    Private Sub frmOpenGeoDb_FormClosing(ByVal eventSender As Object, ByVal eventArgs As FormClosingEventArgs) Handles Me.FormClosing

        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As CloseReason = eventArgs.CloseReason

        Try
            If UnloadMode = CloseReason.UserClosing AndAlso Me.Visible Then
                'set the cancelled flag
                IncCancelled = True
            End If

        Catch ex As Exception
            modCom_Extension.LogError(ex.ToString)
            eventArgs.Cancel = Cancel
        End Try

    End Sub

    ''' <summary>
    ''' Load runs only before the first display, so showing a hidden instance again does not reset
    ''' the flag.
    ''' </summary>
    Private Sub frmOpenGeoDb_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'Initialize the global close flag
        IncCancelled = False
    End Sub
End Class
