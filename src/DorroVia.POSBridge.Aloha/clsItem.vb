''' <summary>
''' Holds one item to be added to an order: its Aloha item ID, entry ID, priority, description,
''' quantity, price, and modifier and message lists, all as plain stored properties. SortKey joins
''' priority, item ID and entry ID into one zero-padded string of 3, 6 and 7 digits, so sorting
''' items by this string orders them by priority, then item ID, then entry ID. For example, priority
''' 2, item 1045 and entry 37 give "002" &amp; "001045" &amp; "0000037" = "0020010450000037". A
''' value wider than its field is written with all its digits, so the parts then no longer line up.
''' </summary>
Friend Class clsItem    'holds current item to be added to an order
    Dim mvarItemID As Integer               'local copy
    Dim mvarEntryID As Integer              'local copy
    Dim mvarPriority As Integer             'local copy
    Dim mvarDesc As String                  'local copy
    Dim mvarQty As Integer                  'local copy
    Dim mvarPrice As Double                 'local copy
    Dim mvarModList As String
    Dim mvarMsgList As String

    Public Property ModList() As String
        Get
            ModList = mvarModList
        End Get
        Set(ByVal value As String)
            mvarModList = value
        End Set
    End Property


    Public Property MsgList() As String
        Get
            MsgList = mvarMsgList
        End Get
        Set(ByVal value As String)
            mvarMsgList = value
        End Set
    End Property


    Public Property Price() As Double
        Get
            Price = mvarPrice
        End Get
        Set(ByVal value As Double)
            mvarPrice = value
        End Set
    End Property

    Public Property Qty() As Integer
        Get
            Qty = mvarQty
        End Get
        Set(ByVal value As Integer)
            mvarQty = value
        End Set
    End Property

    Public Property Priority() As Integer
        Get
            Priority = mvarPriority
        End Get
        Set(ByVal value As Integer)
            mvarPriority = value
        End Set
    End Property

    Public Property [Desc]() As String
        Get
            Desc = mvarDesc
        End Get
        Set(ByVal value As String)
            mvarDesc = value
        End Set
    End Property

    Public Property ItemID() As Integer
        Get
            ItemID = mvarItemID
        End Get
        Set(ByVal value As Integer)
            mvarItemID = value
        End Set
    End Property

    Public Property EntryID() As Integer
        Get
            EntryID = mvarEntryID
        End Get
        Set(ByVal value As Integer)
            mvarEntryID = value
        End Set
    End Property

    Public ReadOnly Property SortKey() As String
        Get
            SortKey = String.Format("{0:000}{1:000000}{2:0000000}", Priority, ItemID, EntryID)
        End Get
    End Property
End Class 'class clsItem
