''' <summary>
''' Contract exposing a single read/write Boolean Enabled property.
''' </summary>
Public Interface IFirePerimeterUpdate

  Property Enabled() As Boolean

End Interface
