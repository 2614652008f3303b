''' <summary>
''' Holds one coded-value entry for a list control. It keeps the code both as the original string
''' (Value) and as an integer (CodedValue), and the display text both as Name and as CVDomain. The
''' constructor converts the string with CInt and falls back to 0 on failure, so "12" gives 12 and
''' "abc" gives 0. ToString returns CVDomain, and only CodedValue and CVDomain can change after
''' construction.
''' </summary>
Public Class clsDomainCntlItem
    Private myValue As String
    Private myName As String
    Private m_Value As Integer
    Private m_sCVDomainName As String
    Public Sub New(ByVal strValue As String, ByVal strName As String)
        myValue = strValue
        myName = strName
        m_sCVDomainName = strName
        Try
            m_Value = CInt(strValue)
        Catch ex As Exception
            m_Value = 0
        End Try
    End Sub

    Public ReadOnly Property Value() As String
        Get
            Value = myValue
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Name = myName
        End Get
    End Property
    Public Property CodedValue() As Integer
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

#Region "ToString"
    Public Overrides Function ToString() As String
        Return m_sCVDomainName
    End Function

#End Region

End Class
