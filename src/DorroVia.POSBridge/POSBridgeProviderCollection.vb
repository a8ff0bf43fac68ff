Imports System.Configuration.Provider

Public Class POSBridgeProviderCollection
    Inherits ProviderCollection

    Public Overloads Overrides Sub Add(ByVal aProvider As System.Configuration.Provider.ProviderBase)
        ' Only POSBridgeProviderBase instances are stored, so the typed indexer below can
        ' always cast what it finds.
        If IsNothing(aProvider) Then Throw New ArgumentNullException("provider")
        If Not TypeOf aProvider Is POSBridgeProviderBase Then Throw New ArgumentException("Invalid provider type")
        Try
            MyBase.Add(aProvider)
        Catch ex As Exception
            Debugger.Break()
        End Try
    End Sub

    Default Shadows ReadOnly Property Item(ByVal name As String) As POSBridgeProviderBase
        Get
            Dim aProvider As POSBridgeProviderBase = Nothing
            ' The base lookup returns Nothing for an unknown name. In that case this indexer
            ' also returns Nothing instead of throwing.
            Dim obj As Object = MyBase.Item(name)
            If obj IsNot Nothing Then
                aProvider = CType(obj, POSBridgeProviderBase)
            End If
            Return aProvider
        End Get
    End Property

End Class
