''' <summary>
''' ResourceFolder is Nothing until something assigns it; no default here.
''' </summary>
Public Module modResources
  'setup in frmConfiguration

  Public ResourceFolder As String

End Module
