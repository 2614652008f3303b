' Stand-in for the host's object library: stdole (OLE fonts and pictures), written from the
' add-in's callers.

Namespace stdole

    Public Interface IFontDisp
        Property Name() As String
        Property Size() As Decimal
        Property Bold() As Boolean
        Property Italic() As Boolean
        Property Underline() As Boolean
        Property Strikethrough() As Boolean
    End Interface

    Public Interface Font
        Inherits IFontDisp
    End Interface

    ''' <summary>An OLE font description: keeps what is set on it.</summary>
    Public Class StdFont
        Implements Font

        Public Property Name() As String = "Arial" Implements IFontDisp.Name
        Public Property Size() As Decimal = 8D Implements IFontDisp.Size
        Public Property Bold() As Boolean Implements IFontDisp.Bold
        Public Property Italic() As Boolean Implements IFontDisp.Italic
        Public Property Underline() As Boolean Implements IFontDisp.Underline
        Public Property Strikethrough() As Boolean Implements IFontDisp.Strikethrough
    End Class

    Public Interface IPictureDisp
    End Interface

End Namespace
