''' <summary>
''' Holds one method that shows a fixed exclamation message box titled "Editing".
''' </summary>
Public Class clsFIMTEditingNET

    Public Sub ShowMsgBox()
        MsgBox("FIMTEditingNET.Editing", MsgBoxStyle.Exclamation, "Editing")
    End Sub


End Class
