''' <summary>
''' Holds one price change: an item ID, a price change ID and a price, each stored and returned
''' unchanged by plain properties with no validation. Until assigned, the integers and the price
''' default to 0.
''' </summary>
Friend Class clsPriceChange
    Private m_PriceChangeID As Integer
    Private m_Price As Double
    Private m_ItemID As Integer

    Property ItemID() As Integer
        Get
            Return (m_ItemID)
        End Get
        Set(ByVal Value As Integer)
            m_ItemID = Value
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

    Property Price() As Double
        Get
            Return (m_Price)
        End Get
        Set(ByVal Value As Double)
            m_Price = Value
        End Set
    End Property

End Class
