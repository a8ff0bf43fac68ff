''' <summary>
''' Holds four values for one menu event: a menu ID, a price change ID, and an effective time and
''' effective period kept as strings. The properties store and return values unchanged with no
''' validation or parsing, so the integers default to 0 and the strings to Nothing until assigned.
''' </summary>
Friend Class clsMenuEvent
    Private m_MenuID As Integer
    Private m_PriceChangeID As Integer
    Private m_EffectiveTime As String
    Private m_EffectivePeriod As String

    Property MenuID() As Integer
        Get
            Return (m_MenuID)
        End Get
        Set(ByVal Value As Integer)
            m_MenuID = Value
        End Set
    End Property

    Property PriceChangeID() As Integer
        Get
            Return (m_PriceChangeID)
        End Get
        Set(ByVal Value As Integer)
            m_PriceChangeID = Value
        End Set
    End Property
    Property EffectiveTime() As String
        Get
            Return (m_EffectiveTime)
        End Get
        Set(ByVal Value As String)
            m_EffectiveTime = Value
        End Set
    End Property

    Property EffectivePeriod() As String
        Get
            Return (m_EffectivePeriod)
        End Get
        Set(ByVal Value As String)
            m_EffectivePeriod = Value
        End Set
    End Property

End Class
