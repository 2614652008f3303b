' Binds a Label to a TextBox so both move, show, hide and enable together. Both controls are
' supplied through their properties and must be set before Location, Enabled, Show or Hide is
' used, or a null reference error follows. Setting Location puts the text box at the point and the
' label at that point shifted by the two offsets.
Imports System.Windows.Forms

Public Class clsLabeledTextBox
    Private m_Location As New System.Drawing.Point
    Private m_Label As Label = Nothing
    Private m_TextBox As TextBox = Nothing
    Private m_ID As Integer = -1
    Private m_LblXOffset As Integer
    Private m_LblYOffset As Integer
    Private m_Enabled As Boolean

    Public Property Enabled() As Boolean
        Get
            Return m_Enabled
        End Get
        Set(ByVal Value As Boolean)
            ' Pushes the same flag to both controls so they switch as a pair.
            m_Enabled = Value
            m_Label.Enabled = Value
            m_TextBox.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Offsets take effect only at the next Location assignment; changing one does not move the
    ''' label by itself.
    ''' </summary>
    Public Property LblXOffset() As Integer
        Get
            Return m_LblXOffset
        End Get
        Set(ByVal value As Integer)
            m_LblXOffset = value
        End Set
    End Property

    Public Property LblYOffset() As Integer
        Get
            Return m_LblYOffset
        End Get
        Set(ByVal value As Integer)
            m_LblYOffset = value
        End Set
    End Property


    Public Property Label() As Label
        Get
            Return m_Label
        End Get
        Set(ByVal value As Label)
            m_Label = value
        End Set
    End Property


    Public Property TextBox() As TextBox
        Get
            Return m_TextBox
        End Get
        Set(ByVal value As TextBox)
            m_TextBox = value
        End Set
    End Property

    Public Property Location() As System.Drawing.Point
        Get
            Return m_Location
        End Get
        Set(ByVal value As System.Drawing.Point)
            ' Point is a structure, so the shifts below alter only the local copy and m_Location
            ' keeps the text box position. Example: (10, 20) with offsets 25 and 0 places the
            ' label at (35, 20).
            m_Location = value
            'Set TextBox Location
            m_TextBox.Location = value
            'Set Label Location
            value.X += m_LblXOffset
            value.Y += m_LblYOffset
            m_Label.Location = value
        End Set
    End Property

    Public Property ID() As Short
        Get
            Return m_ID
        End Get
        Set(ByVal value As Short)
            m_ID = value
        End Set
    End Property


    Public Sub Show()
        m_TextBox.Show()
        m_Label.Show()
    End Sub

    Public Sub Hide()
        m_TextBox.Hide()
        m_Label.Hide()
    End Sub
    ''' <summary>
    ''' Defaults put the label 25 units right of the text box on the same row.
    ''' </summary>
    Public Sub New()
        m_Location.X = 0
        m_Location.Y = 0
        m_LblXOffset = 25
        m_LblYOffset = 0
        m_Enabled = True
    End Sub
End Class
