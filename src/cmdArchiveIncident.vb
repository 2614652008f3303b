' Archives the current incident's workspace into a ZIP file whose folder and name are chosen in a
' dialog. OnClick reads the incident info, takes compaction, archive type, folder and name from
' frmArchiveIncident, and stops if the ZIP already exists. It then compacts if asked, and only
' after that calls BackUpXML or BackUpGDB, so the archived data is the compacted database. The
' command needs ArcMap, a loaded incident workspace and no active edit session, read from the
' shared flags g_HasFimtWorkSpace and g_IsEditing. Option Compare Text makes every string
' comparison here case-insensitive, including the archive type test, the workspace description
' match and the .lock filter.
Option Compare Text
Option Explicit On

Imports System.Environment
Imports System.IO
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.GeoDatabaseDistributed
Imports ColorAdd = System.Drawing.Color
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib

Public NotInheritable Class cmdArchiveIncident
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

    ''' <summary>
    ''' Host application taken from the hook in OnCreate. CompactGDB and both backup methods reach
    ''' the status bar through it, so OnCreate must have run with a non-Nothing hook before OnClick.
    ''' </summary>
    Private m_application As IApplication

    Public Sub New()
        MyBase.New()

        m_caption = "Archive Incident Database"
        m_message = "Compact the incident database and save as an Archive (ZIP) file."
        m_toolTip = "Archive Incident Database"
        m_name = "FIMTUtilitiesNET_cmdArchiveIncident" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand1")

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the hook as the application and fills the shared g_App only if it is still unset, so
    ''' the first command created supplies it. The command is enabled only when the hook is ArcMap's
    ''' application; a Nothing hook changes nothing.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)

        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)

            'Disable if it is not ArcMap
            If g_App Is Nothing Then g_App = m_application
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Evaluated each time the framework asks. All three conditions must hold, and any exception
    ''' while reading them turns the command off instead of propagating.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Enabled = MyBase.Enabled AndAlso _
                          g_HasFimtWorkSpace AndAlso _
                          (Not g_IsEditing)
            Catch
                Enabled = False
            End Try
        End Get
    End Property

    Public Overrides Sub OnClick()

        Try
            ' === Get info on current incident
            Dim pIncInfo As IIncidentInfo = GetIncidentInfo()

            Dim pfrmArchive As frmArchiveIncident
            pfrmArchive = New frmArchiveIncident

            pfrmArchive.Workspace = pIncInfo.IncidentWorkspace
            ' The dialog is seeded with the workspace and a suggested file name that
            ' GetArchiveFilename derives from the incident info.
            pfrmArchive.GdbFileName = CStr(GetArchiveFilename(pIncInfo))
            pfrmArchive.ShowDialog()

            Dim bCompact As Boolean
            Dim sArchiveType As String
            Dim sArchivePath As String
            Dim sArchiveName As String

            ' Cancelling disposes the dialog and returns before anything is touched. Otherwise the
            ' choices are copied into locals first, because the form is disposed right after.
            With pfrmArchive
                If .Cancelled Then
                    .Dispose()
                    Exit Sub
                Else
                    bCompact = .Compact
                    sArchiveType = .ArchiveType
                    ' The folder chosen in the dialog passes through EnsureBackupPath, and its
                    ' result is used both for the existence check and for the backup itself.
                    sArchivePath = CStr(EnsureBackupPath(.Path))
                    sArchiveName = .FileName
                End If
            End With
            pfrmArchive.Dispose()

            Dim zipFileName As FileInfo
            ' Folder, backslash, name and .zip are joined, so folder Arch and name Fire01 give
            ' Arch\Fire01.zip. BackUpGDB and BackUpXML rebuild the same path from the same two
            ' strings.
            zipFileName = New FileInfo(sArchivePath & "\" & sArchiveName & ".zip")

            ' An existing archive ends the command before compaction, so an existing ZIP is left
            ' untouched and the workspace is not compacted.
            If zipFileName.Exists Then
                MsgBox("This file already exists." & vbCrLf & _
                             "Please use a different file name" & vbCrLf & _
                             "or delete the existing file first.", _
                             MsgBoxStyle.Exclamation, "Archive Database")
                Exit Sub
            End If

            If bCompact Then
                With pIncInfo
                    Me.CompactGDB(.IncidentWorkspace)
                End With
            End If

            ' Only "xml", in any case, selects the XML export. Every other archive type takes the
            ' copy-and-zip path.
            If sArchiveType = "xml" Then
                With pIncInfo
                    Me.BackUpXML(.IncidentWorkspace, sArchivePath, sArchiveName)
                End With
            Else
                With pIncInfo
                    Me.BackUpGDB(.IncidentWorkspace, sArchivePath, sArchiveName)
                End With
            End If
        Catch ex As Exception
            ' Any failure is only logged; no message box is shown to the user.
            LogError(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Compacts the workspace in place when it implements IDatabaseCompact and reports CanCompact.
    ''' A workspace without that interface is skipped with no message. Cursor and status bar
    ''' animation are switched on around the blocking Compact call and reset afterwards.
    ''' </summary>
    Private Sub CompactGDB(ByRef pWS As IWorkspace)
        Try
            Dim pAnimation As IAnimationProgressor
            Dim pDBCompact As IDatabaseCompact
            '==Create a cursor object==
            Dim pCursor As IMouseCursor

            pCursor = New MouseCursor
            If TypeOf pWS Is IDatabaseCompact Then
                pDBCompact = CType(pWS, IDatabaseCompact)
                If Not pDBCompact.CanCompact Then
                    MsgBox("Incident database not compactable", _
                      MsgBoxStyle.Information, "Uncompacted")
                Else
                    pAnimation = m_application.StatusBar.ProgressAnimation
                    pAnimation.Animation = 2
                    pAnimation.Message = "Compacting..."
                    pAnimation.Show()
                    m_application.StatusBar.PlayProgressAnimation(True)
                    pCursor.SetCursor(2)
                    pDBCompact.Compact()
                    pCursor.SetCursor(0)
                    m_application.StatusBar.PlayProgressAnimation(False)
                    pAnimation.Hide()
                    pAnimation.Message = "Database compacted"
                End If
            End If
        Catch ex As Exception
            ' The cursor declared inside Try is out of scope in Catch, so a new MouseCursor is
            ' created to reset the cursor, and the status bar animation is stopped.
            LogError(ex.ToString)
            Dim pCursor As IMouseCursor
            pCursor = New MouseCursor
            pCursor.SetCursor(0)
            m_application.StatusBar.PlayProgressAnimation(False)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the workspace into the archive folder, zips that copy, and deletes the copy once the
    ''' ZIP file exists. Only personal and file geodatabases are handled, chosen by the factory's
    ''' description. The copy takes the workspace's own name inside the archive folder, so an
    ''' existing file or folder with that name blocks the archive.
    ''' </summary>
    Private Sub BackUpGDB( _
      ByRef pWS As IWorkspace, _
      ByRef sPath As String, _
      ByRef sFile As String)

        Try

            Dim sZipFileName As String
            sZipFileName = sPath & "\" & sFile & ".zip"
            ' This early exit happens before the cursor and animation are changed, so there is
            ' nothing to reset.
            If File.Exists(sPath & "\" & sFile & ".zip") Then
                MsgBox(sPath & "\" & sFile & ".zip" & vbCrLf _
                  & "Already Exists", MsgBoxStyle.Exclamation, "Archive Incident")
                Exit Sub
            End If

            Dim sPathName As String
            Dim sFileName As String
            Dim pWorkspaceFactory As IWorkspaceFactory
            Dim pAnimation As IAnimationProgressor
            Dim pCursor As ESRI.ArcGIS.Framework.IMouseCursor

            pWorkspaceFactory = Nothing
            pWorkspaceFactory = pWS.WorkspaceFactory

            pCursor = New MouseCursor
            pCursor.SetCursor(2)
            pAnimation = m_application.StatusBar.ProgressAnimation
            pAnimation.Animation = 2
            pAnimation.Message = "Archiving Database..."
            pAnimation.Show()
            pAnimation.Play()
            ' Shared message for both cases where the copy target already exists, such as a
            ' workspace that itself lives in the archive folder.
            Dim message As String = "Incident workspace cannot be archived." & vbCrLf
            message += "Command copies the Incident workspace to the" & vbCrLf
            message += "export directory, but the workspace is already" & vbCrLf
            message += "in the export directory."

            ' WorkspaceDescription(False) returns the singular description. Under Option Compare
            ' Text the Case labels match it regardless of letter case.
            Select Case pWorkspaceFactory.WorkspaceDescription(False)

                ' A personal geodatabase is a single file, so one File.Copy reproduces it next to
                ' the ZIP.
                Case "Personal Geodatabase"
                    sFileName = Path.GetFileName(pWS.PathName)
                    sPathName = sPath & "\" & sFileName

                    If Not File.Exists(sPathName) Then

                        File.Copy(pWS.PathName, sPathName)

                        Dim pZipFile As IZipArchive
                        pZipFile = New ZipArchive
                        pZipFile.CreateArchive(sZipFileName)
                        ' CloseArchive sits in Finally, so the archive is closed even when AddFile
                        ' throws. The exception still reaches the outer handlers.
                        Try
                            pZipFile.AddFile(sPathName)
                        Finally
                            pZipFile.CloseArchive()
                        End Try

                        ' The temporary copy is deleted only when the ZIP file exists, so a failed
                        ' zip leaves the copy in the archive folder.
                        If File.Exists(sZipFileName) Then
                            If File.Exists(sPathName) Then
                                File.Delete(sPathName)
                            End If
                        End If

                    Else
                        MsgBox(message, MsgBoxStyle.Exclamation, "Archive Database")
                    End If

                ' A file geodatabase is a folder, so it is rebuilt as a folder of the same name
                ' inside the archive folder.
                Case "File Geodatabase"

                    sFileName = Path.GetFileName(pWS.PathName)
                    sPathName = sPath & "\" & sFileName

                    If Not System.IO.Directory.Exists(sPathName) Then

                        System.IO.Directory.CreateDirectory(sPathName)

                        Dim dirPath As DirectoryInfo
                        dirPath = New DirectoryInfo(pWS.PathName)
                        Dim files() As FileInfo
                        With dirPath
                            ' GetFiles returns only the top-level files of the geodatabase folder;
                            ' subfolders are not copied.
                            files = .GetFiles()
                        End With

                        For Each pFile As FileInfo In files
                            ' Lock files are left out, and under Option Compare Text so is a name
                            ' ending in .LOCK. All other files are copied with overwrite allowed.
                            If Path.GetExtension(pFile.FullName) <> ".lock" Then
                                pFile.CopyTo(sPathName & "\" & pFile.Name, True)
                            End If
                        Next

                        System.Windows.Forms.Application.DoEvents()

                        Dim fz As New FastZip()
                        fz.CreateEmptyDirectories = True
                        ' FastZip scans the archive folder recursively, with the copied folder's
                        ' name passed as its file filter and empty directories kept.
                        fz.CreateZip(sZipFileName, sPath, True, sFileName)

                        ' As in the personal case, the copied folder is removed recursively only
                        ' once the ZIP exists.
                        If File.Exists(sZipFileName) Then
                            If System.IO.Directory.Exists(sPathName) Then
                                System.IO.Directory.Delete(sPathName, True)
                            End If
                        End If
                    Else
                        MsgBox(message, MsgBoxStyle.Exclamation, "Archive Database")
                    End If
                ' Any other workspace type gets a message, and nothing is copied or zipped.
                Case Else
                    MsgBox("Incident workspace cannot be archived." & vbCrLf _
                      & "Must be either an Access or File PGDB", _
                      MsgBoxStyle.Exclamation, "Archive Database")
            End Select

            ' Cleanup runs after any of the three cases, restoring the cursor and stopping and
            ' hiding the animation.
            pWorkspaceFactory = Nothing
            pCursor.SetCursor(0)
            pAnimation.Message = "Finished Archiving Database"
            pAnimation.Stop()
            pAnimation.Hide()

        Catch ex As SharpZipBaseException
            ' Zip library errors and all other errors are handled the same way: logged, cursor
            ' reset, "Archiving Error" shown in the status bar, and the animation stopped and
            ' hidden.
            LogError(ex.ToString)
            Dim pCursor As ESRI.ArcGIS.Framework.IMouseCursor
            pCursor = New MouseCursor
            pCursor.SetCursor(0)
            m_application.StatusBar.Message(0) = "Archiving Error"
            m_application.StatusBar.PlayProgressAnimation(False)
            m_application.StatusBar.HideProgressAnimation()

        Catch ex As Exception
            LogError(ex.ToString)
            Dim pCursor As ESRI.ArcGIS.Framework.IMouseCursor
            pCursor = New MouseCursor
            pCursor.SetCursor(0)
            m_application.StatusBar.Message(0) = "Archiving Error"
            m_application.StatusBar.PlayProgressAnimation(False)
            m_application.StatusBar.HideProgressAnimation()
        End Try

    End Sub

    ''' <summary>
    ''' Exports the whole workspace as geodatabase XML directly to the ZIP path, with no temporary
    ''' copy. The existence check for that path is done in OnClick.
    ''' </summary>
    Private Sub BackUpXML( _
      ByRef pWS As IWorkspace, _
      ByRef sPath As String, _
      ByRef sFile As String)

        Try
            Dim pCursor As ESRI.ArcGIS.Framework.IMouseCursor
            pCursor = New MouseCursor
            pCursor.SetCursor(2)
            Dim pAnimation As IAnimationProgressor
            pAnimation = m_application.StatusBar.ProgressAnimation
            pAnimation.Animation = 2
            pAnimation.Message = "Archiving Database..."
            pAnimation.Show()
            m_application.StatusBar.PlayProgressAnimation(True)

            Dim pGDB_XMLExp As IGdbXmlExport
            pGDB_XMLExp = New GdbExporter

            Dim sZipFileName As String
            sZipFileName = sPath & "\" & sFile & ".zip"
            ' ExportWorkspace takes the workspace, output file, binary-geometry, compressed and
            ' metadata flags. Here compressed output is requested, and it goes to the .zip name.
            pGDB_XMLExp.ExportWorkspace(pWS, sZipFileName, False, True, True)

            pCursor.SetCursor(0)
            m_application.StatusBar.PlayProgressAnimation(False)
            pAnimation.Hide()
            pAnimation.Message = "Finished Archiving"
        Catch ex As Exception
            ' As in CompactGDB, a fresh cursor object resets the cursor, because the one declared
            ' in Try is out of scope here.
            LogError(ex.ToString)
            Dim pCursor As ESRI.ArcGIS.Framework.IMouseCursor
            pCursor = New MouseCursor
            pCursor.SetCursor(0)
            m_application.StatusBar.PlayProgressAnimation(False)
        End Try

    End Sub

End Class
