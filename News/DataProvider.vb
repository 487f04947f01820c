' Loads a data-access back end chosen in configuration and reaches it through one shared abstract
' type. The section handler turns the data configuration section into a ProviderConfiguration,
' whose entries are Provider objects holding each element's name, type and remaining attributes.
' DataProvider.Instance picks the default entry, creates its type by reflection and keeps the
' object in the cache under dataprovider, so later calls within 20 minutes reuse it. Concrete
' subclasses implement the abstract settings, zone, reporter and news operations.
Imports System
Imports System.Web
Imports System.Configuration
Imports System.Collections.Specialized
Imports System.Xml
Imports System.Data
Imports System.Data.SqlClient
Imports System.Reflection

''' <summary>
''' Describes one configured provider element, built from its XML attributes and read-only
''' afterwards.
''' </summary>
Public Class Provider
    '********************************************************************************************
    ' Declarations
    '
    'Holds the name of the provider
    Private _ProviderName As String
    'Holds the type of the provider
    Private _ProviderType As String
    'Holds the attributes of the provider
    Private _ProviderAttributes As New NameValueCollection()

    '********************************************************************************************
    ' Constructors
    '
    'Constructor
    Public Sub New(ByVal Attributes As XmlAttributeCollection)
        ' A missing name or type attribute makes the indexer return Nothing, so reading Value
        ' throws before anything is stored.
        Dim oXmlAttribute As XmlAttribute

        'Set the name of the provider
        _ProviderName = Attributes("name").Value
        'Set the type of the provider
        _ProviderType = Attributes("type").Value
        'set the attributes
        For Each oXmlAttribute In Attributes
            ' Every attribute other than name and type is copied into Attributes unchanged, keyed
            ' by its attribute name.
            If oXmlAttribute.Name <> "name" And oXmlAttribute.Name <> "type" Then
                _ProviderAttributes.Add(oXmlAttribute.Name, oXmlAttribute.Value)
            End If
        Next
    End Sub

    '********************************************************************************************
    ' Property Methods
    '
    'Returns the name of the provider
    Public ReadOnly Property Name() As String
        Get
            Return _ProviderName
        End Get
    End Property

    'Returns the type of the provider
    Public ReadOnly Property Type() As String
        Get
            Return _ProviderType
        End Get
    End Property

    'Returns the attributes of the provider
    Public ReadOnly Property Attributes() As NameValueCollection
        Get
            Return _ProviderAttributes
        End Get
    End Property
End Class

''' <summary>
''' The configuration system calls Create with the section's XML node, and the filled
''' ProviderConfiguration becomes the section's value.
''' </summary>
Class ProviderConfigurationHandler
    Implements IConfigurationSectionHandler
    Public Overridable Function Create(ByVal parent As Object, ByVal context As Object, ByVal node As XmlNode) As Object Implements IConfigurationSectionHandler.Create
        Dim newProviderConfiguration As New ProviderConfiguration
        newProviderConfiguration.LoadValuesFromConfigurationXml(node)

        Return newProviderConfiguration
    End Function
End Class

''' <summary>
''' Methods that return IDataReader leave closing the reader to the caller, as News does.
''' </summary>
Public MustInherit Class DataProvider
    Public MustOverride Function GetNewsSettings() As IDataReader
    Public MustOverride Sub UpdateNewsSettings(ByVal companyName As String, ByVal siteName As String, ByVal siteUrl As String, ByVal applicationUrl As String, ByVal email As String, ByVal mailServer As String, ByVal requiresauthentication As Boolean, ByVal MailUsername As String, ByVal MailPassword As String, ByVal notifyeditors As Boolean, ByVal notifyadministrators As Boolean)

    Public MustOverride Function GetZoneById(ByVal id As Integer) As IDataReader
    Public MustOverride Function GetZoneById(ByVal id As Integer, ByVal LoadZoneNews As Boolean) As IDataReader
    Public MustOverride Sub InsertZone(ByVal Name As String, ByVal Description As String, ByVal NewsNumber As Integer, ByVal Template As String, ByVal FontName As String, ByVal FontSize As Integer, ByVal FontColor As String, ByVal RssEnabled As Boolean)
    Public MustOverride Sub UpdateZone(ByVal Name As String, ByVal Description As String, ByVal NewsNumber As Integer, ByVal Template As String, ByVal FontName As String, ByVal FontSize As Integer, ByVal FontColor As String, ByVal RssEnabled As Boolean, ByVal Id As Integer)
    Public MustOverride Sub DeleteZone(ByVal Id As Integer)
    Public MustOverride Function GetAllZones() As IDataReader

    Public MustOverride Function GetReporterById(ByVal id As Integer) As IDataReader
    Public MustOverride Sub InsertReporter(ByVal Name As String, ByVal Email As String, ByVal Username As String, ByVal Password As String, ByVal Status As String, ByVal Signature As String, ByVal Phone As String, ByVal Address As String, ByVal Language As String)
    Public MustOverride Sub UpdateReporter(ByVal Name As String, ByVal Email As String, ByVal Username As String, ByVal Password As String, ByVal Status As String, ByVal Signature As String, ByVal Phone As String, ByVal Address As String, ByVal Language As String, ByVal Id As Integer)
    Public MustOverride Sub DeleteReporter(ByVal Id As Integer)
    Public MustOverride Sub InsertReporterZones(ByVal ReporterId As Integer, ByVal ZoneId As Integer)
    Public MustOverride Sub DeleteReporterZones(ByVal ReporterId As Integer)
    Public MustOverride Function LoginReporter(ByVal Username As String, ByVal Password As String) As Integer
    Public MustOverride Function GetAllReporters() As IDataReader
    Public MustOverride Function GetAllEditors() As IDataReader
    Public MustOverride Function GetAllAdministrators() As IDataReader

    ''' <summary>
    ''' The Id constructor of News expects two result sets here: the news row with columns id
    ''' through reporterid, then one row per zone with zoneid and name.
    ''' </summary>
    Public MustOverride Function GetNewsById(ByVal Id As Integer) As IDataReader
    ''' <summary>
    ''' Takes the zone id first and the news id second; News reads only the first row of the first
    ''' result set.
    ''' </summary>
    Public MustOverride Function GetNewsByIdAndZoneId(ByVal ZoneId As Integer, ByVal NewsId As Integer) As IDataReader
    Public MustOverride Sub InsertNews(ByVal Name As String, ByVal Source As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Summary As String, ByVal Description As String, ByVal ThumbNail As String, ByVal Link As String, ByVal IsActive As Boolean, ByVal ReporterId As Integer)
    Public MustOverride Sub UpdateNews(ByVal Name As String, ByVal Source As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Summary As String, ByVal Description As String, ByVal ThumbNail As String, ByVal Link As String, ByVal IsActive As Boolean, ByVal ReporterId As Integer, ByVal Id As Integer)
    Public MustOverride Sub DeleteNews(ByVal Id As Integer)
    Public MustOverride Sub InsertNewsZones(ByVal NewsId As Integer, ByVal ZoneId As Integer)
    Public MustOverride Sub DeleteNewsZones(ByVal NewsId As Integer)

    ''' <summary>
    ''' PageIndex and PageSize select one page of news; how pages are numbered is decided by the
    ''' implementation.
    ''' </summary>
    Public MustOverride Function GetAllNews(ByVal PageIndex As Integer, ByVal PageSize As Integer) As IDataReader


    ''' <summary>
    ''' On a cache miss it reads configuration, instantiates the provider, caches it and returns it;
    ''' otherwise it returns the cached object.
    ''' </summary>
    Public Shared Function Instance() As DataProvider

        'Try to get provider from cache
        Dim oProvider As DataProvider = CType(DataCache.GetCache("dataprovider"), DataProvider)
        ' A cache hit skips the configuration read and the reflection entirely.
        If Not oProvider Is Nothing Then Return oProvider

        'Create Provider with the Provider Factory
        Dim configuration As ProviderConfiguration = ProviderConfiguration.GetProviderConfiguration("data")
        Dim objProvider As Provider = CType(configuration.Providers(configuration.DefaultProvider), Provider)

        'Use Relection to Create an Instance of the provider
        Dim typeName As String = objProvider.Type
        ' Type.GetType with False returns Nothing for an unknown name, and CreateInstance then
        ' raises ArgumentNullException; a type outside this assembly and mscorlib needs its
        ' assembly-qualified name, a public parameterless constructor, and DataProvider as a base
        ' for the cast.
        oProvider = CType(Activator.CreateInstance(Type.GetType(typeName, False)), DataProvider)

        'Add the Provider to Cache
        DataCache.AddToCache("dataprovider", oProvider)

        ' Caching went through the AddToCache overload that reads HttpContext.Current, so building
        ' the provider needs a live request.
        Return oProvider

    End Function

End Class
