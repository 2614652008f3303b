''' <summary>
''' Logging contract: records program errors, writes log entries that can optionally be shown, and
''' reports an error path.
''' </summary>
Public Interface IExtensionLogger
  Sub LogError(ByVal sProgramName As String, ByVal sError As String)
  Sub LogEntry(ByVal sLogMessage As String, Optional ByVal bShowLog As Boolean = False)
  Function ErrorPath() As String

End Interface
