''' <summary>
''' Shows one report's text read-only and lets the user copy it or save it under the incident's
''' document folder.
''' </summary>
Friend Class frmReport
    Inherits System.Windows.Forms.Form

    Private _info As IIncidentInfo
    Private _title As String

    Public Sub New(info As IIncidentInfo, reportText As String, reportTitle As String)
        ' This call is required by the designer.
        InitializeComponent()
        _info = info
        txtReport.Text = reportText
        _title = reportTitle
    End Sub

    Private Sub cmdCopy_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdCopy.Click
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetText(txtReport.Text)
    End Sub

    Private Sub cmdOK_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdOK.Click
        ' Hidden, not closed, so the instance and its text stay usable; whoever created the form
        ' decides when to dispose of it.
        Me.Hide()
    End Sub

    Private Sub cmdSave_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdSave.Click
        Dim saveFileDialog1 As New SaveFileDialog
        saveFileDialog1.DefaultExt = "txt"
        'Restore the current directory when the dialog closes
        saveFileDialog1.RestoreDirectory = True

        Try

            saveFileDialog1.FileName = GstopNaming.GetReportFilename(_info, _title) & ".txt"
            saveFileDialog1.Filter = "Text files (*.txt)|*.txt|All files|*.*"


            'Show the dialog.
            Dim result As DialogResult = saveFileDialog1.ShowDialog()
            Dim file As String

            If result = Windows.Forms.DialogResult.OK Then

                'Write the report text to the chosen file.
                file = GetFimtFileName(saveFileDialog1.FileName)
                System.IO.File.WriteAllText(file, txtReport.Text)

            End If
        Catch ex As Exception
            ' Failures from the dialog, the path check or the write are logged and shown to the
            ' user, and no retry is offered.
            LogError(ex.ToString)
            MessageBox.Show(Me, "The report could not be saved." & vbCrLf & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Keeps only the file name the user chose and puts it in the folder returned by
    ''' EnsureDocumentPath.
    ''' </summary>
    Private Function GetFimtFileName(fn As String) As String
        '
        ' File name specified has been either hand editted or the auto-generated one using the current map
        '  extent is invalid.  Parse out the file name, folder name, then attempt to write the file
        '  directly to the incident's document folder
        '
        Dim folder As String
        Dim name As String

        Dim idx = fn.LastIndexOf(IO.Path.DirectorySeparatorChar)
        ' Rejects a path whose last separator (a backslash on Windows) is before index 5, so
        ' "C:\ab\r.txt" (index 5) passes but "C:\r.txt" (index 2) throws.
        If idx < 5 Then
            Throw New Exception("Invalid report location specified: " & fn)
        End If
        name = fn.Substring(idx + 1)
        folder = fn.Substring(0, idx)

        folder = GstopNaming.EnsureDocumentPath(folder)

        If Not IO.Directory.Exists(folder) Then
            '
            ' not much we can do if this doesn't exist, FIMT doesn't seem to be installed
            '   correctly
            '
            Throw New Exception("Unable to find FIMT report folder " & folder)
        End If
        Return folder & "\" & name

    End Function

End Class
