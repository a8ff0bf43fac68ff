''' <summary>
''' Holds the session's terminal, staff and order context as read-write properties. Each property is
''' backed by one private field and has no validation or side effects. Until they are set, integers
''' read 0, flags read False and AlohaLogin reads Nothing, so callers must assign values before
''' relying on them.
''' </summary>
Class LoginCredentials

    'things used throughout the bridge session to keep track and reference the active user, app settings
    Private intCOMTermID As Integer
    ''' <summary>
    ''' AlohaLogin stores and returns this reference as given. Assigning a new object drops the old
    ''' reference without releasing or disposing it.
    ''' </summary>
    Private objCOMAlohaLogin As clsAlohaLogin
    Private intCOMManagerID As Integer
    Private intTableNum As Integer
    Private intQueueID As Integer
    Private intOrderMode As Integer
    Private blnPriceOnly As Boolean
    Private intVoidReasonID As Integer
    Private intCOMEmployeeID As Integer
    Private intCOMEmployeeJobCode As Integer
    ''' <summary>
    ''' ClockedIn and LoggedIn are stored independently, and nothing here keeps them consistent.
    ''' Being logged in therefore does not imply being clocked in, or the reverse.
    ''' </summary>
    Private blnClockedIn As Boolean
    Private blnLoggedIn As Boolean

    Public Property AlohaLogin As clsAlohaLogin
        Get
            Return objCOMAlohaLogin
        End Get
        Set(value As clsAlohaLogin)
            objCOMAlohaLogin = value
        End Set
    End Property

    ''' <summary>
    ''' Any integer is accepted, including 0 and negatives. Because 0 is also the unset value, a
    ''' reader cannot tell an assigned 0 from no assignment.
    ''' </summary>
    Public Property COMTermID As Integer
        Get
            Return intCOMTermID
        End Get
        Set(value As Integer)
            intCOMTermID = value
        End Set
    End Property

    Public Property COMEmployeeID As Integer
        Get
            Return intCOMEmployeeID
        End Get
        Set(value As Integer)
            intCOMEmployeeID = value
        End Set
    End Property

    Public Property COMEmployeeJobCode As Integer
        Get
            Return intCOMEmployeeJobCode
        End Get
        Set(value As Integer)
            intCOMEmployeeJobCode = value
        End Set
    End Property

    Public Property ClockedIn As Boolean
        Get
            Return blnClockedIn
        End Get
        Set(value As Boolean)
            blnClockedIn = value
        End Set
    End Property

    Public Property LoggedIn As Boolean
        Get
            Return blnLoggedIn
        End Get
        Set(value As Boolean)
            blnLoggedIn = value
        End Set
    End Property

    Public Property TableNum As Integer
        Get
            Return intTableNum
        End Get
        Set(value As Integer)
            intTableNum = value
        End Set
    End Property

    Public Property QueueID As Integer
        Get
            Return intQueueID
        End Get
        Set(value As Integer)
            intQueueID = value
        End Set
    End Property

    Public Property orderMode As Integer
        Get
            Return intOrderMode
        End Get
        Set(value As Integer)
            intOrderMode = value
        End Set
    End Property

    Public Property COMManagerID As Integer
        Get
            Return intCOMManagerID
        End Get
        Set(value As Integer)
            intCOMManagerID = value
        End Set
    End Property

    Public Property PriceOnly As Boolean
        Get
            Return blnPriceOnly
        End Get
        Set(value As Boolean)
            blnPriceOnly = value
        End Set
    End Property

    ''' <summary>
    ''' VoidReasonID, like the other IDs, is read back exactly as last written, and nothing clears
    ''' it between uses.
    ''' </summary>
    Public Property VoidReasonID As Integer
        Get
            Return intVoidReasonID
        End Get
        Set(value As Integer)
            intVoidReasonID = value
        End Set
    End Property
End Class
