''' <summary>
''' A changeable name and ID pair. DisplayName joins them as "name, # id", so ItemName "Soup" and
''' ItemID "12" give "Soup, # 12". With neither set, it gives ", # ".
''' </summary>
Public Class cDisplayItem

    Private mName As String
    Private mID As String

    Public Property ItemName() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    Public Property ItemID() As String
        Get
            Return mID
        End Get
        Set(ByVal value As String)
            mID = value
        End Set
    End Property

    Public ReadOnly Property DisplayName() As String
        Get
            Return ItemName & ", # " & ItemID
        End Get
    End Property

    Public Sub New()

    End Sub

End Class
