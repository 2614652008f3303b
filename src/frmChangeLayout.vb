' Lets the user pick a map template from the .mxd files in ResourceFolder's Templates folder,
' listing each by a display name. SelectedTemplate maps display names to full paths and back
' through GetShortName and GetLongFileName.
Option Compare Text

Public Class frmChangeLayout
    Public Property SelectedTemplate() As String
        Get
            If lstFiles.SelectedItem Is Nothing Then Return Nothing
            Return GetLongFileName(TryCast(lstFiles.SelectedItem, String))
        End Get
        Set(ByVal value As String)
            ' FindStringExact takes the first item equal to the text, ignoring case, and finds
            ' nothing until Shown has filled the list.
            Dim iPos As Integer = lstFiles.FindStringExact(GetShortName(value))
            If iPos >= 0 Then
                lstFiles.SetSelected(iPos, True)
            End If
        End Set
    End Property
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Function GetShortName(ByVal filename As String) As String
        ' Keeps the text after the last backslash, drops ".mxd" in any case and turns underscores
        ' into spaces, so "C:\Maps\My_Map.MXD" becomes "My Map".
        Return Replace(filename.Substring(filename.LastIndexOf("\") + 1), ".mxd", "", Compare:=CompareMethod.Text).Replace("_", " ")
    End Function

    Private Function GetLongFileName(ByVal filename As String) As String
        For Each path As String In IO.Directory.GetFiles(ResourceFolder + "Templates\", "*.mxd")
            ' Option Compare Text makes this match ignore case.
            If GetShortName(path) = filename Then Return path
        Next
        ' With no match, reverses the name mapping, so "My Map" gives Templates\My_Map.mxd,
        ' whether or not that file exists.
        Return ResourceFolder + "Templates\" + filename.Replace(" ", "_") + ".mxd"
    End Function

    Private Sub frmChangeLayout_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        ' Fills only while the list is empty, so showing the form again keeps the items and
        ' selection.
        If lstFiles.Items Is Nothing OrElse lstFiles.Items.Count = 0 Then
            For Each filename As String In IO.Directory.GetFiles(ResourceFolder + "Templates\", "*.mxd")
                lstFiles.Items.Add(GetShortName(filename))
            Next
        End If
    End Sub
End Class
