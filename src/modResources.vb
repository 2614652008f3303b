''' <summary>
''' ResourceFolder is Nothing until something assigns it; no default here.
''' </summary>
Public Module modResources
  'setup in frmConfiguration

  Public ResourceFolder As String

  ' The Data folder below the application folder, with the separators around it, as
  ' modActivateStyles joins it to My.Application.Info.DirectoryPath.
  Public Const gsResourceFolder As String = "\Data\"

End Module
