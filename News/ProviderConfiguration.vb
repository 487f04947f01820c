Imports System.Configuration
Imports System.Xml

''' <summary>
''' The "data" section of the configuration: its default provider and every provider listed in it,
''' each a Provider keyed by its name. ProviderConfigurationHandler builds it.
''' </summary>
Public Class ProviderConfiguration
    Private _DefaultProvider As String
    Private _Providers As New Hashtable()

    Public Shared Function GetProviderConfiguration(ByVal strProvider As String) As ProviderConfiguration
        Return CType(ConfigurationManager.GetSection(strProvider), ProviderConfiguration)
    End Function

    Friend Sub LoadValuesFromConfigurationXml(ByVal node As XmlNode)
        _DefaultProvider = node.Attributes("defaultProvider").Value

        For Each oProvider As XmlNode In node.SelectNodes("providers/add")
            _Providers.Add(oProvider.Attributes("name").Value, New Provider(oProvider.Attributes))
        Next
    End Sub

    Public ReadOnly Property DefaultProvider() As String
        Get
            Return _DefaultProvider
        End Get
    End Property

    Public ReadOnly Property Providers() As Hashtable
        Get
            Return _Providers
        End Get
    End Property
End Class
