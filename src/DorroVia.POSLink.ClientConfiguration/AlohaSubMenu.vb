''' <summary>
''' Holds an integer id and a long name, both fixed at construction. ToString returns the long name,
''' so a list control that shows these objects displays the name.
''' </summary>
Public Class AlohaSubMenu

    Dim _id As Integer, _longname As String

    Public Sub New(ByVal id As Integer, ByVal longname As String)
        _id = id
        _longname = longname
    End Sub

    Public ReadOnly Property Id() As Integer
        Get
            Return _id
        End Get
    End Property

    Public ReadOnly Property Longname() As String
        Get
            Return _longname
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return _longname
    End Function
End Class
