' Wraps a feature layer for list display, where ToString returns the layer's name, or an empty
' string if reading the name throws.
Imports ESRI.ArcGIS.Carto
Public Class clsFeaLayItem

    Private m_pFeaLay As IFeatureLayer
    Public ReadOnly Property FeatureLayer() As IFeatureLayer
        Get
            FeatureLayer = m_pFeaLay
        End Get
    End Property

    Public Overrides Function ToString() As String
        Try
            ToString = m_pFeaLay.Name
        Catch ex As Exception
            ToString = ""
        End Try
    End Function

    Public Sub New(ByVal pLay As IFeatureLayer)
        m_pFeaLay = pLay
    End Sub

End Class
