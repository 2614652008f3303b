' Stand-in for the host program: the application window.
Public Class MainForm
    Inherits Form

    Private ReadOnly m_app As MxApplication

    Public Sub New(ByVal application As MxApplication)
        m_app = application
        m_app.Window = Me
        Text = "ArcMap - " & m_app.MxDocument.Title
        Size = New Size(1100, 750)
    End Sub

End Class
