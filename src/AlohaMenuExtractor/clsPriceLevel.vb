''' <summary>
''' Pairs a price level ID with a price. getMenuItemElem reads entries of gloPriceLevelRecords as
''' this type and emits their Price as the item's PRICE.
''' </summary>
Friend Class clsPriceLevel
    Private m_PriceLevelID As Integer
    Private m_Price As Double

    Property Price() As Double
        Get
            Return (m_Price)
        End Get
        Set(ByVal Value As Double)
            m_Price = Value
        End Set
    End Property

    Property PriceLevelID() As Integer
        Get
            Return (m_PriceLevelID)
        End Get
        Set(ByVal Value As Integer)
            m_PriceLevelID = Value
        End Set
    End Property

End Class
