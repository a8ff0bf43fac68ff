''' <summary>
''' Turns a raw error number into a 12-bit code, its readable text, or a one-line message that joins
''' both. Each function masks the input with &amp;HFFF on its own, so the upper bits never change
''' the result, and the number and text in the combined message always come from the same code. No
''' state is kept between calls, and no function writes back to its ByRef argument, so they can be
''' called in any order.
''' </summary>
Module modAlohaErr

    ''' <summary>
    ''' Only the low 12 bits hold the code, e.g. &amp;H2021 (8225) gives &amp;H021 = 33.
    ''' </summary>
    Public Function getAlohaErrorNum(ByRef rawNum As Integer) As Integer
        ' And on a negative Integer also keeps just the low 12 bits, so the result is always 0 to
        ' 4095. For example, -1 gives 4095, which getAlohaErrorText then maps to "".
        getAlohaErrorNum = rawNum And &HFFF
    End Function
    ''' <summary>
    ''' Maps the low 12 bits to readable text. Code 0, 63, 117 to 132, anything above 133, and any
    ''' other unlisted code give "".
    ''' </summary>
    Public Function getAlohaErrorText(ByRef rawNum As Integer) As String
        Dim errorNum As Integer
        ' Every branch of the Select Case assigns this, Case Else included, so Trim never sees an
        ' unassigned string.
        Dim errorStr As String

        ' This is the same mask as getAlohaErrorNum, so the lookup uses exactly the number that
        ' getAlohaErrNumAndText prints. For example, &H1001 (4097) reduces to 1 and reads
        ' "Unauthorized terminal".
        errorNum = rawNum And &HFFF
        ' Several entries carry a trailing space. The Trim at the end removes it, so callers get
        ' no trailing blanks.
        Select Case errorNum
            ' Codes run from 1 to 116 with only 63 skipped, plus 133. Each code appears once, so
            ' exactly one branch sets the text. A new code needs its own Case here, or it comes
            ' back as empty text.
            Case 1 : errorStr = "Unauthorized terminal"
            Case 2 : errorStr = "Someone already logged in"
            Case 3 : errorStr = "Could not find employee"
            Case 4 : errorStr = "Invalid employee password"
            Case 5 : errorStr = "Invalid Magcard" 'mag card
            Case 6 : errorStr = "Employee logged in on other terminal"
            Case 7 : errorStr = "No one logged in"
            Case 8 : errorStr = "Already clocked in"
            Case 9 : errorStr = "Too many shifts today"
            Case 10 : errorStr = "Invalid jobcode for employee"
            Case 11 : errorStr = "Unknown employee clock in error"
            Case 12 : errorStr = "Not clocked in "
            Case 13 : errorStr = "Need to checkout first"
            Case 14 : errorStr = "Unknown employee clock out error"
            Case 15 : errorStr = "No checkout"
            Case 16 : errorStr = "Already checked out"
            Case 17 : errorStr = "Invalid queue"
            Case 18 : errorStr = "Invalid table"
            Case 19 : errorStr = "Open checks on table"
            Case 20 : errorStr = "Table is closed"
            Case 21 : errorStr = "Only one check per table allowed "
            Case 22 : errorStr = "Invalid check"
            Case 23 : errorStr = "Check has unordered items"
            Case 24 : errorStr = "Check not fully tendered"
            Case 25 : errorStr = "Invalid payment"
            Case 26 : errorStr = "No local printer "
            Case 27 : errorStr = "Invalid tender "
            Case 28 : errorStr = "Check is closed"
            Case 29 : errorStr = "Check is empty"
            Case 30 : errorStr = "Employee not assigned to drawer"
            Case 31 : errorStr = "Employee drawer not on local terminal"
            Case 32 : errorStr = "Table in use on other terminal"
            Case 33 : errorStr = "Invalid item " 'Entry not found
            Case 34 : errorStr = "No entry "
            Case 35 : errorStr = "Invalid order mode" 'Invalid seat?
            Case 36 : errorStr = "Invalid void reason"
            Case 37 : errorStr = "Invalid entry" 'bad price? bad mod code? tricky...
            Case 38 : errorStr = "Unavailable item"
            Case 39 : errorStr = "Invalid ModCode"
            Case 40 : errorStr = "Modifier not allowed for parent item"
            Case 41 : errorStr = "Modifier requirements not met"
            Case 42 : errorStr = "Item is not an open item"
            Case 43 : errorStr = "Need more payment info"
            Case 44 : errorStr = "Employee drawer balance not confirmed"
            Case 45 : errorStr = "Jobcode cannot close checks"
            Case 46 : errorStr = "Bad payment track info"
            Case 47 : errorStr = "Illegal declared tips amount"
            Case 48 : errorStr = "Illegal declared cash amount"
            Case 49 : errorStr = "Table not found"
            Case 50 : errorStr = "Table in use"
            Case 51 : errorStr = "No local cashier"
            Case 52 : errorStr = "Employee cannot tender cash"
            Case 53 : errorStr = "Check is missing items from required category"
            Case 54 : errorStr = "Check has pending payments"
            Case 55 : errorStr = "Check is full"
            Case 56 : errorStr = "Could not print Back Office gift certificate"
            Case 57 : errorStr = "Too many checks on table"
            Case 58 : errorStr = "Entry already selected"
            Case 59 : errorStr = "Invalid special message"
            Case 60 : errorStr = "Invalid menu"
            Case 61 : errorStr = "No pivot seating"
            Case 62 : errorStr = "Too many seats"
            ' There is no entry for 63, so it falls to Case Else.
            Case 64 : errorStr = "Not supported in Quick Service"
            Case 65 : errorStr = "Not supported in Table Service"
            Case 66 : errorStr = "Cannot adjust finalized gift card payment"
            Case 67 : errorStr = "Finalizing gift card payment, must wait to close check "
            Case 68 : errorStr = "Check is from previous shift"
            Case 69 : errorStr = "Employee is checked out"
            Case 70 : errorStr = "Invalid exception modifier group"
            Case 71 : errorStr = "Item not in exception modifier group"
            Case 72 : errorStr = "No entries selected"
            Case 73 : errorStr = "No entries moved"
            Case 74 : errorStr = "Invalid CompType"
            Case 75 : errorStr = "Invalid Promotion"
            Case 76 : errorStr = "Invalid Comp"
            Case 77 : errorStr = "Invalid Promo"
            Case 78 : errorStr = "FOHCOM Currently Busy"
            Case 79 : errorStr = "FOHCOM Server Exception"
            Case 80 : errorStr = "Check has payments pending signature verification"
            Case 81 : errorStr = "COM Invalid Parameter"
            Case 82 : errorStr = "EFrequency Invalid Request"
            Case 83 : errorStr = "Invalid EFrequency Card Number"
            Case 84 : errorStr = "EFrequency Invalid Prefix"
            ' This text keeps its closing period, because Trim strips only leading and trailing
            ' spaces.
            Case 85 : errorStr = "Manager Override is Required."
            Case 86 : errorStr = "EFrequency Unknown Error"
            Case 87 : errorStr = "Manager Not Clocked In"
            Case 88 : errorStr = "Illegal Break Type for Shift"
            Case 89 : errorStr = "The provided combo of break type and paid is invalid"
            Case 90 : errorStr = "Logged in employee cannot break when they have open tables"
            Case 91 : errorStr = "Logged in employee cannot break since they already on break"
            Case 92 : errorStr = "Invalid Break Type for Employee"
            Case 93 : errorStr = "The Employee is not currently on a break"
            Case 94 : errorStr = "The Employee did not meet the enforced break time"
            Case 95 : errorStr = "The supplied password contains NON-NUMERIC chars"
            Case 96 : errorStr = "The system is not setup to use passwords"
            Case 97 : errorStr = "The password is less than the minimum password length"
            Case 98 : errorStr = "The password is greater than the maximum password length"
            Case 99 : errorStr = "The supplied employee must login with a magcard"
            Case 100 : errorStr = "A manager must clockout this employee"
            Case 101 : errorStr = "The specified magcard is already in use with another employee"
            Case 102 : errorStr = "The employee does not have the jobcode to access in order to clear passwords"
            Case 103 : errorStr = "The employee is terminated"
            Case 104 : errorStr = "The employee is locked on another terminal"
            Case 105 : errorStr = "Cannot perform the specified action since the employee is currently clocked in"
            Case 106 : errorStr = "Cannot delete the clockout since the employee does not have a shift"
            Case 107 : errorStr = "The employee is not scheduled to work at this time"
            Case 108 : errorStr = "The employee cannot work another shift"
            Case 109 : errorStr = "The employee cannot clock out yet to due punctuality reasons"
            Case 110 : errorStr = "Cannot find the drawer associated with the employee"
            Case 111 : errorStr = "The drawer being assigned to the employee is in use by another employee"
            Case 112 : errorStr = "The employees password has been cleared, but a password was provided"
            Case 113 : errorStr = "The employee is checked in"
            Case 114 : errorStr = "This employee needs a manager in order to be checked out"
            Case 115 : errorStr = "This employee does not have the rights to delete a clockout"
            Case 116 : errorStr = "This employee does not have the rights to delete a checkout"
            ' The only code listed above 116.
            Case 133 : errorStr = "Invalid Order Number" 'In Aloha, this is a message constant =IDS_OUT_MSG_CHECK_DOES_NOT_EXIST(?)
            ' After the mask the largest possible code is 4095, so this branch covers 0, 63, 117
            ' to 132, and 134 to 4095.
            Case Else : errorStr = ""
        End Select
        ' Trim also turns the Case Else result into a plain "", so callers can test for empty
        ' text.
        getAlohaErrorText = Trim(errorStr)

    End Function

    ''' <summary>
    ''' Gives a leading space, the code in decimal, then the text, e.g. 33 becomes " ERROR #33:
    ''' Invalid item". An unknown code leaves nothing after the colon.
    ''' </summary>
    Public Function getAlohaErrNumAndText(ByRef rawNum As Integer) As String
        ' The ": " separator is written even when the text is empty, so an unknown code such as 63
        ' gives " ERROR #63: " with a trailing space. The number is the masked code in decimal, so
        ' a raw 8225 prints as 33, not 8225.
        getAlohaErrNumAndText = " ERROR #" & getAlohaErrorNum(rawNum) & ": " & getAlohaErrorText(rawNum)
    End Function

End Module
