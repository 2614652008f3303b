' Plain record for one incident layer: names, layer-file variants, live current and history
' layers, and ordering for adding layers and symbol dialogs.
Imports ESRI.ArcGIS.Carto

Public Class clsFIMTLayerInfo
    Public LayerKey As String
    Public ClassName As String
    Public HistoryClassName As String
    Public LayerFileName As String
    Public BWLayerFileName As String
    Public NoHaloLayerFileName As String
    Public NoHaloBWLayerFileName As String
    Public CurrentLayer As IFeatureLayer
    Public CurrentHistLayer As IFeatureLayer
    Public HistoryGroup As String
    Public ShapeFileName As String
    Public HistShapeFileName As String
    Public LayerAddOrder As Short
    Public SymbolDialogOrder As Short
    Sub New()
    End Sub

End Class
