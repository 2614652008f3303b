''' <summary>
''' Container class for coded value domain items in a domain combo box.
''' </summary>
Public Class clsCVDItem
    Private m_Value As Integer
    Private m_sCVDomainName As String

    ''' <summary>
    ''' Construct a cvd item from value and display pair strings.
    ''' </summary>
    Public Sub New(ByVal value As Integer, ByVal sDomainName As String)
        m_Value = value
        m_sCVDomainName = sDomainName
    End Sub
    Public Property CodedValue() As Integer
        Get
            Return m_Value
        End Get
        Set(ByVal value As Integer)
            m_Value = value
        End Set
    End Property
    ''' <summary>
    ''' Value and CodedValue share one field, so setting either one changes both.
    ''' </summary>
    Public Property Value() As Integer
        Get
            Return m_Value
        End Get
        Set(ByVal value As Integer)
            m_Value = value
        End Set
    End Property
    Public Property CVDomain() As String
        Get
            Return m_sCVDomainName
        End Get
        Set(ByVal value As String)
            m_sCVDomainName = value
        End Set
    End Property

    ''' <summary>
    ''' Overide the default ToString() to show meaningful information in the control.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' The combo box shows ToString, so the list displays the domain name, not the integer
        ' code.
        Return m_sCVDomainName
    End Function
End Class
