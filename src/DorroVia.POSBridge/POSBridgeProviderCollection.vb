' Holds the configured bridge providers, accepts only POSBridgeProviderBase instances, and returns
' them already typed when looked up by name.
Imports System.Configuration.Provider

Public Class POSBridgeProviderCollection
    Inherits ProviderCollection

    Public Overloads Overrides Sub Add(ByVal aProvider As System.Configuration.Provider.ProviderBase)
        If IsNothing(aProvider) Then Throw New ArgumentNullException("provider")
        ' Other provider types are rejected here, so the Item getter's cast always matches.
        If Not TypeOf aProvider Is POSBridgeProviderBase Then Throw New ArgumentException("Invalid provider type")
        Try
            MyBase.Add(aProvider)
        Catch ex As Exception
            ' Base Add failures, such as a duplicate name, are caught and only break into the
            ' debugger, so the caller sees no exception.
            Debugger.Break()
        End Try
    End Sub

    Default Shadows ReadOnly Property Item(ByVal name As String) As POSBridgeProviderBase
        Get
            Return CType(MyBase.Item(name), POSBridgeProviderBase)
        End Get
    End Property

End Class
