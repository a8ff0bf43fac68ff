''' <summary>
''' Groups the terminal, login, manager, table, queue and order-mode settings for one interface
''' session. AlohaLogin stays Nothing until assigned, and the numeric fields default to 0.
''' </summary>
Friend Class clsAlohaIntCreds
    Inherits Object
    ''' <summary>
    ''' Each property below reads or writes one of these fields directly, with no range or
    ''' consistency checks, so any Integer, negative or zero included, is kept as given.
    ''' </summary>
    Private intCOMTermID As Integer
    Private objCOMAlohaLogin As clsAlohaLogin
    Private intCOMManagerID As Integer
    Private intTableNum As Integer
    Private intQueueID As Integer
    Private intOrderMode As Integer
    ''' <summary>
    ''' Unlike the numeric fields, this flag starts as False until PriceOnly is set.
    ''' </summary>
    Private blnPriceOnly As Boolean
    Private intVoidReasonID As Integer

    Public Property AlohaLogin() As clsAlohaLogin
        Get
            AlohaLogin = objCOMAlohaLogin
        End Get

        Set(ByVal Value As clsAlohaLogin)
            ' Stores the reference itself, not a copy, so later changes to that clsAlohaLogin's
            ' employee id or password show through AlohaLogin, and its ClockedIn lookup uses
            ' whatever id it holds at read time.
            objCOMAlohaLogin = Value
        End Set
    End Property

    Public Property COMTermID() As Integer
        Get
            COMTermID = intCOMTermID
        End Get

        Set(ByVal Value As Integer)
            intCOMTermID = Value
        End Set
    End Property

    Public Property TableNum() As Integer
        Get
            TableNum = intTableNum
        End Get

        Set(ByVal Value As Integer)
            intTableNum = Value
        End Set
    End Property

    Public Property QueueID() As Integer
        Get
            QueueID = intQueueID
        End Get

        Set(ByVal Value As Integer)
            intQueueID = Value
        End Set
    End Property

    Public Property OrderMode() As Integer
        Get
            OrderMode = intOrderMode
        End Get

        Set(ByVal Value As Integer)
            intOrderMode = Value
        End Set
    End Property

    Public Property COMManagerID() As Integer
        Get
            COMManagerID = intCOMManagerID
        End Get

        Set(ByVal Value As Integer)
            intCOMManagerID = Value
        End Set
    End Property

    Public Property PriceOnly() As Boolean
        Get
            PriceOnly = blnPriceOnly
        End Get
        Set(ByVal Value As Boolean)
            blnPriceOnly = Value
        End Set

    End Property

    Public Property VoidReasonID() As Integer
        Get
            VoidReasonID = intVoidReasonID
        End Get
        Set(ByVal Value As Integer)
            ' Like the other setters, this stores the reason id without checking it against any
            ' list of valid reasons.
            intVoidReasonID = Value
        End Set
    End Property

End Class
