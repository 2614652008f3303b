''' <summary>
''' Plain holder pairing a geodatabase field with shapefile and code field names and an optional
''' domain.
''' </summary>
Public Class clsFIMTFieldInfo
    Public GDBFieldName As String
    Public ShapeFieldName As String
    Public CodeFieldName As String
    Public DomainName As String
    Public Domain As ESRI.ArcGIS.Geodatabase.IDomain
    Public GDBField As ESRI.ArcGIS.Geodatabase.IField
    Public SHPField As ESRI.ArcGIS.Geodatabase.IField
    Sub New()

    End Sub


End Class
