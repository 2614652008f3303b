' Shows a message in the ArcMap status bar, logging instead of throwing when the bar is missing or
' the write fails.
Option Compare Text
Option Explicit On

Public Module modSetMXStatusMsg

    Public Sub SetMXStatusMsg(ByVal Message As String)
        Try
            Dim pStatusBar As ESRI.ArcGIS.esriSystem.IStatusBar
            pStatusBar = My.ArcMap.Application.StatusBar

            If pStatusBar IsNot Nothing Then
                Try
                    ' Pane 0 is the status bar's message pane.
                    pStatusBar.Message(0) = Message
                Catch
                    m_pLog.WriteLogEntry("SetMXStatusMsg() Unspecified error on write to Status Bar.", False)
                End Try
            Else
                m_pLog.WriteLogEntry("SetMXStatusMsg() Status Bar is NOTHING", False)
            End If
            pStatusBar = Nothing
        Catch ex As Exception
            m_pLog.HandleErrorNET("Extension", ex.ToString)
        End Try
    End Sub

End Module
