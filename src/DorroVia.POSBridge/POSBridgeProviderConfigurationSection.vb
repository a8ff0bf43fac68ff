' Maps the configuration section that lists the bridge providers and names the default one. The
' providers element is read as a ProviderSettingsCollection.
Imports System.Configuration

Public Class POSBridgeProviderConfigurationSection
    Inherits ConfigurationSection

    <ConfigurationProperty("providers")> _
    Public ReadOnly Property Providers() As System.Configuration.ProviderSettingsCollection
        Get
            Return CType(Me("providers"), System.Configuration.ProviderSettingsCollection)
        End Get
    End Property

    ''' <summary>
    ''' If the attribute is absent, the name falls back to StandalonePOSBridgeProvider, and the
    ''' validator rejects an empty name.
    ''' </summary>
    <ConfigurationProperty("defaultProvider", DefaultValue:="StandalonePOSBridgeProvider"), StringValidatorAttribute(MinLength:=1)> _
    Public Property DefaultProvider() As String
        Get
            Return CType(Me("defaultProvider"), String)
        End Get
        Set(ByVal Value As String)
            Me("defaultProvider") = Value
        End Set
    End Property
End Class
