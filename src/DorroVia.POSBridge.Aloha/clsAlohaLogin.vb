' Holds one Aloha employee's ID, job code and login password, and reports whether that employee is
' clocked in by looking the ID up in the shared alohaDepot. The three settable properties only
' store values. ClockedIn reads the depot afresh on each call, so alohaDepot must be set first or
' the result is False.
Option Strict On

Friend Class clsAlohaLogin
    Inherits Object

    Private intCOMEmployeeID As Integer
    Private intCOMEmployeeJobCode As Integer
    Private strCOMEmployeeLoginPassword As String = ""

    Public Property COMEmployeeID() As Integer
        Get
            COMEmployeeID = intCOMEmployeeID
        End Get
        Set(ByVal Value As Integer)
            intCOMEmployeeID = Value
        End Set
    End Property

    Public Property COMEmployeeJobCode() As Integer
        Get
            COMEmployeeJobCode = intCOMEmployeeJobCode
        End Get
        Set(ByVal Value As Integer)
            intCOMEmployeeJobCode = Value
        End Set
    End Property

    Public Property COMEmployeeLoginPassword() As String
        Get
            COMEmployeeLoginPassword = strCOMEmployeeLoginPassword
        End Get
        Set(ByVal Value As String)
            strCOMEmployeeLoginPassword = Value
        End Set
    End Property

    Public ReadOnly Property ClockedIn() As Boolean
        Get
            Dim objEmp As IberLib53.IberObject
            Dim empEnum As IberLib53.IberEnum
            ClockedIn = False
            If alohaDepot Is Nothing Then
                Exit Property
            End If
            ' Errors from the depot calls are swallowed. A failed FindObjectFromId leaves empEnum
            ' Nothing and exits, and a failed GetBoolVal skips the assignment, so any failure
            ' reads as False. A nonzero CLOCKED_IN flag means clocked in.
            On Error Resume Next
            empEnum = alohaDepot.FindObjectFromId(INTERNAL_EMPLOYEES, intCOMEmployeeID)
            If empEnum Is Nothing Then Exit Property
            objEmp = empEnum.First
            If objEmp Is Nothing Then Exit Property
            ClockedIn = (objEmp.GetBoolVal("CLOCKED_IN") <> 0)
            objEmp = Nothing
            empEnum = Nothing
            Err.Clear()
        End Get
    End Property
End Class
