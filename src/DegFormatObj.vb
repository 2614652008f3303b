' Pairs a coordinate string with the format it is written in; the constructor sets both values
' once and the properties only read them, so an instance never changes after creation.
Option Compare Text
Option Strict Off
Option Explicit On


Public Class DegFormatObj
    Private myDegStr As String
    Private myDegFmt As modExtensionNETGlobals.FIMTCoordinateFormat

    Public Sub New(ByVal strDegStr As String, ByVal FIMTDegFmt As modExtensionNETGlobals.FIMTCoordinateFormat)
        myDegStr = strDegStr
        myDegFmt = FIMTDegFmt
    End Sub

    Public ReadOnly Property DegStr() As String
        Get
            DegStr = myDegStr
        End Get
    End Property

    Public ReadOnly Property DegFmt() As modExtensionNETGlobals.FIMTCoordinateFormat
        Get
            DegFmt = myDegFmt
        End Get
    End Property

End Class
