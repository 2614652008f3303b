' Appends timestamped lines to a log file chosen at construction and reports problems to the user
' with message boxes. Every write first asks bLoggingEnabled, which allows logging when the state
' set through ExtensionEnabled is esriESEnabled or when a flag file exists on C:\. HandleErrorNET
' asks the user whether to show the log, and WriteErrorLog then formats and appends the entry and
' opens the log if the answer was Yes. WriteLogEntry appends plain messages and can open the log
' through ShowLog.
Imports System.Diagnostics
Imports ESRI.ArcGIS.esriSystem
Imports System.Reflection
Public Class clsFIMTLoggerNET
    Private m_sLogPath As String
    Private m_pAssemblyName As AssemblyName
    Private m_bExtensionEnabled As esriExtensionState

    Public Sub New(ByVal sPath As String, ByVal pAssemblyName As AssemblyName)
        m_sLogPath = sPath
        m_pAssemblyName = pAssemblyName
        ' Logging stays off from the initial state until ExtensionEnabled sets esriESEnabled,
        ' unless the flag file exists; the "New" entry below depends on the same check.
        m_bExtensionEnabled = CType(0, esriExtensionState)
        WriteLogEntry("New")
    End Sub

    Public Function GetLogPath() As String
        Return m_sLogPath
    End Function

    ''' <summary>
    ''' When logging is off, this returns False with no dialog and no write. The Yes/No answer is
    ''' passed on, so the log opens only after the entry has been appended.
    ''' </summary>
    Public Function HandleErrorNET(ByVal sCallerProgName As String, ByVal sError As String) As Boolean
        Dim sExtendedError As String
        Dim msgResponse As MsgBoxResult
        Try

            If bLoggingEnabled() = False Then Exit Function
            sExtendedError = vbCrLf + "Error Source " + vbCrLf + sError
            msgResponse = MsgBox("An error has occured in the application." + vbCrLf + "The error description is being written to " + m_sLogPath _
                         + vbCrLf + "Yes To Show Log", MsgBoxStyle.YesNo, "FIMT Error")
            HandleErrorNET = WriteErrorLog(sCallerProgName, sExtendedError, msgResponse)

        Catch ex As Exception
            MsgBox("WriteErrorLog Error: " + ex.ToString, MsgBoxStyle.Exclamation, "Error Handler")
        End Try
    End Function
    Private Function WriteErrorLog(ByVal sCallerProgName As String, ByVal sError As String, ByVal msgResponse As MsgBoxResult) As Boolean
        Dim sw As System.IO.TextWriter
        Dim sLogMessage As String
        Dim iIndexMatch As Integer
        Dim iIndexMatchStart As Integer
        Try
            If bLoggingEnabled() = False Then Exit Function

            ' Entry layout is time, error, caller, assembly version, separated by commas; commas
            ' inside the error text are not escaped.
            sLogMessage = GetTimeString() + ", " + sError + ", " + sCallerProgName + ", " + m_pAssemblyName.Version.ToString

            ' trim out the file path
            sLogMessage = sLogMessage.Replace(vbCrLf, "")
            iIndexMatch = sLogMessage.IndexOf("C:\", StringComparison.Ordinal)
            If (iIndexMatch > 1) Then
                iIndexMatchStart = sLogMessage.IndexOf("\Fimt\", iIndexMatch, StringComparison.Ordinal)
                If iIndexMatchStart > iIndexMatch Then
                    sLogMessage = sLogMessage.Substring(0, iIndexMatch) & sLogMessage.Substring(iIndexMatchStart + 1)
                End If
            End If

            ' open log file for appending and write to it.
            sw = New System.IO.StreamWriter(m_sLogPath, True)
            If sw Is Nothing Then
                MsgBox("Unable to open logfile: " + m_sLogPath + " for error logging.", MsgBoxStyle.Exclamation, "Error Handler")
                Exit Function
            End If

            With sw
                .WriteLine(sLogMessage)
                .Close()
            End With

            If msgResponse = vbYes Then
                ' Starting a process on the file path opens it in the application associated with
                ' its file type.
                Process.Start(m_sLogPath)
            End If
            WriteErrorLog = True

        Catch ex As Exception
            MsgBox("WriteErrorLog Error: " + ex.ToString, MsgBoxStyle.Exclamation, "Error Handler")
            WriteErrorLog = False
        End Try
    End Function
    ''' <summary>
    ''' Returns False without writing when logging is off. With bShowLog set, the result is
    ''' ShowLog's result instead of True.
    ''' </summary>
    Public Function WriteLogEntry(ByVal sLogMessage As String, Optional ByVal bShowLog As Boolean = False) As Boolean
        Dim sw As System.IO.TextWriter
        Dim sLogString As String
        Try
            If bLoggingEnabled() = False Then Exit Function
            sLogString = GetTimeString() + ", " + sLogMessage
            ' remove line feeds
            sLogString = sLogString.Replace(vbCrLf, "")
            ' open log file for appending and write to it.
            sw = New System.IO.StreamWriter(m_sLogPath, True)
            If sw Is Nothing Then
                MsgBox("Unable to open logfile: " + m_sLogPath + " for error logging.", MsgBoxStyle.Exclamation, "Error Handler")
                Exit Function
            End If

            With sw
                .WriteLine(sLogString)
                .Close()
            End With
            If bShowLog Then
                WriteLogEntry = ShowLog()
            Else
                WriteLogEntry = True
            End If
        Catch ex As Exception
            MsgBox("WriteLogEntry Error: " + ex.ToString, MsgBoxStyle.Exclamation, "Log Entry")
            WriteLogEntry = False
        End Try
    End Function
    ''' <summary>
    ''' A missing log file produces an information message but still returns True; only an exception
    ''' returns False.
    ''' </summary>
    Public Function ShowLog() As Boolean
        Try
            If System.IO.File.Exists(m_sLogPath) = True Then
                Process.Start(m_sLogPath)
                ShowLog = True
                Exit Function
            Else
                MsgBox("Show Log, Can not find log file: " + m_sLogPath, MsgBoxStyle.Information, "Show Log")
            End If
            ShowLog = True
        Catch ex As Exception
            MsgBox("Show Log Error: " + ex.ToString, MsgBoxStyle.Information, "Show Log")
            ShowLog = False
        End Try
    End Function
    ''' <summary>
    ''' Converts the tick count with CLng and formats it as a short date and a long time in the
    ''' current culture.
    ''' </summary>
    Private Function GetTimeFromTicks(ByVal dTicks As Double) As String
        Try
            Dim nDateTime As New Date(CLng(dTicks))
            GetTimeFromTicks = nDateTime.ToString("d") + ", " + nDateTime.ToString("T")
        Catch ex As Exception
            MsgBox("WriteErrorLog Error: " + ex.ToString, MsgBoxStyle.Exclamation, "GetTimeString()")
            GetTimeFromTicks = "GetTimeFromTicks Error"
        End Try
    End Function
    Private Function GetTimeString() As String
        Try
            ' The current culture's default format is used, so timestamps vary with the machine's
            ' locale.
            GetTimeString = DateTime.Now.ToString
        Catch ex As Exception
            MsgBox("WriteErrorLog Error: " + ex.ToString, MsgBoxStyle.Exclamation, "GetTimeString()")
            GetTimeString = "GetTimeString Error"
        End Try
    End Function

    Public WriteOnly Property ExtensionEnabled() As esriExtensionState
        Set(ByVal value As esriExtensionState)
            m_bExtensionEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' The flag-file check comes first, so the file turns logging on whatever the extension state;
    ''' an exception during the check also counts as enabled.
    ''' </summary>
    Private Function bLoggingEnabled() As Boolean
        Try
            If System.IO.File.Exists("C:\XXFIMTDebugFlagFile.txt") Then Return True

            If m_bExtensionEnabled = esriExtensionState.esriESEnabled Then
                bLoggingEnabled = True
            Else
                bLoggingEnabled = False
            End If
        Catch ex As Exception
            bLoggingEnabled = True

        End Try
    End Function

End Class
