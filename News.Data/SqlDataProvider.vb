' Implements the DataProvider operations against SQL Server, with each method running one stored
' procedure through SqlHelper. The constructor reads the default provider of the "data"
' configuration section once and keeps its connection string and type. Every data method passes
' that connection string, so construction must succeed before any call. Read methods hand back an
' IDataReader, write methods return nothing, and LoginReporter returns one scalar converted to
' Integer. Links between reporters or news and zones are written by separate insert and delete
' calls, not by the entity writes themselves.
Imports System.Data.SqlClient
Imports News.Component
Public Class SqlDataProvider
    Inherits DataProvider


#Region " Private Members "
    ''' <summary>
    ''' Set only in the constructor and read by every data method through the connectionString
    ''' property.
    ''' </summary>
    Private _connectionString As String
    ''' <summary>
    ''' Holds the provider's "type" attribute, exposed read-only through the type property.
    ''' </summary>
    Private _type As String
#End Region

#Region " Properties "

    Public ReadOnly Property connectionString() As String
        Get
            Return _connectionString
        End Get
    End Property

    Public ReadOnly Property type() As String
        Get
            Return _type
        End Get
    End Property
#End Region

#Region " Constructors "

    ''' <summary>
    ''' Takes no arguments, so all settings come from configuration: the section's DefaultProvider
    ''' name picks one entry of Providers, and CType throws InvalidCastException if that entry
    ''' cannot be converted to Provider, before either field is set.
    ''' </summary>
    Public Sub New()
        ' Read the configuration specific information for this Provider
        Dim objProvider As Provider
        Dim objProviderConfiguration As ProviderConfiguration = ProviderConfiguration.GetProviderConfiguration("data")

        objProvider = CType(objProviderConfiguration.Providers(objProviderConfiguration.DefaultProvider), Provider)

        ' Read the attributes for this provider

        _connectionString = objProvider.Attributes("connectionString")
        _type = objProvider.Attributes("type")
    End Sub

#End Region

    ''' <summary>
    ''' Runs spGetNewsSettings with no parameters; the caller owns the returned reader and should
    ''' close it so its connection is released.
    ''' </summary>
    Public Overrides Function GetNewsSettings() As IDataReader
        Return SqlHelper.ExecuteReader(connectionString, CommandType.StoredProcedure, "spGetNewsSettings")
    End Function

    ''' <summary>
    ''' Each argument becomes a named parameter whose SQL type is inferred from its .NET value, so
    ''' the three Booleans go as bit values. SqlClient binds stored-procedure parameters by name, so
    ''' these names must match spUpdateNewsSettings exactly while their order does not matter. A
    ''' Nothing string leaves the parameter value null, which SqlClient treats as not supplied
    ''' rather than as DBNull.
    ''' </summary>
    Public Overrides Sub UpdateNewsSettings(ByVal companyName As String, ByVal siteName As String, ByVal siteUrl As String, ByVal applicationUrl As String, ByVal email As String, ByVal mailServer As String, ByVal requiresauthentication As Boolean, ByVal MailUsername As String, ByVal MailPassword As String, ByVal notifyeditors As Boolean, ByVal notifyadministrators As Boolean)
        SqlHelper.ExecuteNonQuery(connectionString, CommandType.StoredProcedure, "spUpdateNewsSettings", _
            New SqlParameter("@CompanyName", companyName), _
            New SqlParameter("@SiteName", siteName), _
            New SqlParameter("@SiteUrl", siteUrl), _
            New SqlParameter("@ApplicationUrl", applicationUrl), _
            New SqlParameter("@Email", email), _
            New SqlParameter("@Mailserver", mailServer), _
            New SqlParameter("@RequiresAuthentication", requiresauthentication), _
            New SqlParameter("@MailUsername", MailUsername), _
            New SqlParameter("@MailPassword", MailPassword), _
            New SqlParameter("@NotifyEditors", notifyeditors), _
            New SqlParameter("@NotifyAdministrators", notifyadministrators))
    End Sub

#Region " Zones "

    ''' <summary>
    ''' Forwards id unchecked; whatever spGetZoneById returns for an unknown id reaches the caller
    ''' as is.
    ''' </summary>
    Public Overrides Function GetZoneById(ByVal id As Integer) As System.Data.IDataReader

        Return SqlHelper.ExecuteReader(connectionString, CommandType.StoredProcedure, "spGetZoneById", New SqlParameter("@Id", id))
    End Function

    Public Overrides Function GetZoneById(ByVal id As Integer, ByVal LoadZoneNews As Boolean) As IDataReader
        Return SqlHelper.ExecuteReader(connectionString, CommandType.StoredProcedure, "spGetZoneByIdAndZoneNews", New SqlParameter("@Id", id))

    End Function

    ''' <summary>
    ''' NewsNumber and FontSize go as integers and RssEnabled as a bit. Being a Sub, it returns no
    ''' id for the new zone, so a caller needing it has to read the zones back, for example through
    ''' GetAllZones.
    ''' </summary>
    Public Overrides Sub InsertZone(ByVal Name As String, ByVal Description As String, ByVal NewsNumber As Integer, ByVal Template As String, ByVal FontName As String, ByVal FontSize As Integer, ByVal FontColor As String, ByVal RssEnabled As Boolean)
        SqlHelper.ExecuteNonQuery(connectionString, CommandType.StoredProcedure, "spInsertZone", _
            New SqlParameter("@Name", Name), _
            New SqlParameter("@Description", Description), _
            New SqlParameter("@NewsNumber", NewsNumber), _
            New SqlParameter("@Template", Template), _
            New SqlParameter("@FontName", FontName), _
            New SqlParameter("@FontSize", FontSize), _
            New SqlParameter("@FontColor", FontColor), _
            New SqlParameter("@RssEnabled", RssEnabled))
    End Sub

    Public Overrides Sub UpdateZone(ByVal Name As String, ByVal Description As String, ByVal NewsNumber As Integer, ByVal Template As String, ByVal FontName As String, ByVal FontSize As Integer, ByVal FontColor As String, ByVal RssEnabled As Boolean, ByVal Id As Integer)
        SqlHelper.ExecuteNonQuery(connectionString, CommandType.StoredProcedure, "spUpdateZone", _
            New SqlParameter("@Name", Name), _
            New SqlParameter("@Description", Description), _
            New SqlParameter("@NewsNumber", NewsNumber), _
            New SqlParameter("@Template", Template), _
            New SqlParameter("@FontName", FontName), _
            New SqlParameter("@FontSize", FontSize), _
            New SqlParameter("@FontColor", FontColor), _
            New SqlParameter("@RssEnabled", RssEnabled), _
            New SqlParameter("@Id", Id))
    End Sub

    ''' <summary>
    ''' Only the zone id is sent; how rows that reference the zone are treated is left to
    ''' spDeleteZone.
    ''' </summary>
    Public Overrides Sub DeleteZone(ByVal Id As Integer)
        SqlHelper.ExecuteNonQuery(connectionString, CommandType.StoredProcedure, "spDeleteZone", _
            New SqlParameter("@Id", Id))
    End Sub

    Public Overrides Function GetAllZones() As IDataReader
        Return SqlHelper.ExecuteReader(connectionString, CommandType.StoredProcedure, "spGetAllZones")
    End Function

#End Region

#Region " Reporters "

    Public Overrides Function GetReporterById(ByVal id As Integer) As System.Data.IDataReader
        Return SqlHelper.ExecuteReader(connectionString, CommandType.StoredProcedure, "spGetReporterById", New SqlParameter("@Id", id))
    End Function

    ''' <summary>
    ''' Nine String arguments map one-to-one onto named parameters; since they share one type,
    ''' swapping two at a call site still compiles and stores values under the wrong parameters.
    ''' </summary>
    Public Overrides Sub InsertReporter(ByVal Name As String, ByVal Email As String, ByVal Username As String, ByVal Password As String, ByVal Status As String, ByVal Signature As String, ByVal Phone As String, ByVal Address As String, ByVal Language As String)
        SqlHelper.ExecuteNonQuery(connectionString, CommandType.StoredProcedure, "spInsertReporter", _
        New SqlParameter("@Name", Name), _
        New SqlParameter("@Email", Email), _
        New SqlParameter("@Username", Username), _
        New SqlParameter("@Password", Password), _
        New SqlParameter("@Status", Status), _
        New SqlParameter("@Signature", Signature), _
        New SqlParameter("@Phone", Phone), _
        New SqlParameter("@Address", Address), _
        New SqlParameter("@Language", Language))
    End Sub

    Public Overrides Sub UpdateReporter(ByVal Name As String, ByVal Email As String, ByVal Username As String, ByVal Password As String, ByVal Status As String, ByVal Signature As String, ByVal Phone As String, ByVal Address As String, ByVal Language As String, ByVal Id As Integer)
        SqlHelper.ExecuteNonQuery(connectionString, CommandType.StoredProcedure, "spUpdateReporter", _
            New SqlParameter("@Name", Name), _
            New SqlParameter("@Email", Email), _
            New SqlParameter("@Username", Username), _
            New SqlParameter("@Password", Password), _
            New SqlParameter("@Status", Status), _
            New SqlParameter("@Signature", Signature), _
            New SqlParameter("@Phone", Phone), _
            New SqlParameter("@Address", Address), _
            New SqlParameter("@Language", Language), _
            New SqlParameter("@Id", Id))
    End Sub

    Public Overrides Sub DeleteReporter(ByVal Id As Integer)
        SqlHelper.ExecuteNonQuery(connectionString, CommandType.StoredProcedure, "spDeleteReporter", New SqlParameter("@Id", Id))
    End Sub

    ''' <summary>
    ''' Adds one reporter-to-zone link per call; assigning several zones takes one call per zone id.
    ''' </summary>
    Public Overrides Sub InsertReporterZones(ByVal ReporterId As Integer, ByVal ZoneId As Integer)
        SqlHelper.ExecuteNonQuery(connectionString, CommandType.StoredProcedure, "spInsertreporterZones", _
            New SqlParameter("@ReporterId", ReporterId), _
            New SqlParameter("@ZoneId", ZoneId))
    End Sub
    ''' <summary>
    ''' Takes no zone id, so it cannot target a single link. If spDeletereporterZones clears all of
    ''' the reporter's links, replacing them means calling this first and then InsertReporterZones
    ''' per zone; the reverse order would remove the links just added.
    ''' </summary>
    Public Overrides Sub DeleteReporterZones(ByVal ReporterId As Integer)
        SqlHelper.ExecuteNonQuery(connectionString, CommandType.StoredProcedure, "spDeletereporterZones", _
            New SqlParameter("@ReporterId", ReporterId))
    End Sub

    ''' <summary>
    ''' ExecuteScalar yields the first column of the first row. If the procedure returns no row, the
    ''' result is Nothing and CInt turns it into 0; a DBNull value would instead make CInt throw
    ''' InvalidCastException.
    ''' </summary>
    Public Overrides Function LoginReporter(ByVal Username As String, ByVal Password As String) As Integer
        Return CInt(SqlHelper.ExecuteScalar(connectionString, CommandType.StoredProcedure, "spLoginReporter", _
            New SqlParameter("@Username", Username), _
            New SqlParameter("@Password", Password)))
    End Function

    ''' <summary>
    ''' This and the two methods below differ only in the procedure name and take no filter; how
    ''' reporters, editors and administrators are told apart is decided inside those procedures.
    ''' </summary>
    Public Overrides Function GetAllReporters() As IDataReader
        Return SqlHelper.ExecuteReader(connectionString, CommandType.StoredProcedure, "spGetAllReporters")
    End Function

    Public Overrides Function GetAllEditors() As IDataReader
        Return SqlHelper.ExecuteReader(connectionString, CommandType.StoredProcedure, "spGetAllEditors")
    End Function
    Public Overrides Function GetAllAdministrators() As IDataReader
        Return SqlHelper.ExecuteReader(connectionString, CommandType.StoredProcedure, "spGetAllAdministrators")
    End Function
#End Region

#Region " News "
    Public Overrides Function GetNewsById(ByVal Id As Integer) As System.Data.IDataReader
        Return SqlHelper.ExecuteReader(connectionString, CommandType.StoredProcedure, "spGetNewsById", New SqlParameter("@Id", Id))
    End Function

    ''' <summary>
    ''' The signature takes ZoneId before NewsId; both are Integer, so a swapped call still compiles
    ''' and asks for the wrong pair.
    ''' </summary>
    Public Overrides Function GetNewsByIdAndZoneId(ByVal ZoneId As Integer, ByVal NewsId As Integer) As System.Data.IDataReader
        Return SqlHelper.ExecuteReader(connectionString, CommandType.StoredProcedure, "spGetNewsByIdAndZoneId", _
            New SqlParameter("@ZoneId", ZoneId), _
            New SqlParameter("@NewsId", NewsId))
    End Function

    ''' <summary>
    ''' StartDate and EndDate go as datetime values with no check that StartDate comes first, and
    ''' ReporterId is forwarded without checking that the reporter exists.
    ''' </summary>
    Public Overrides Sub InsertNews(ByVal Name As String, ByVal Source As String, ByVal StartDate As System.DateTime, ByVal EndDate As System.DateTime, ByVal Summary As String, ByVal Description As String, ByVal ThumbNail As String, ByVal Link As String, ByVal IsActive As Boolean, ByVal ReporterId As Integer)
        SqlHelper.ExecuteNonQuery(connectionString, CommandType.StoredProcedure, "spInsertNews", _
              New SqlParameter("@Name", Name), _
              New SqlParameter("@Source", Source), _
              New SqlParameter("@StartDate", StartDate), _
              New SqlParameter("@EndDate", EndDate), _
              New SqlParameter("@Summary", Summary), _
              New SqlParameter("@Description", Description), _
              New SqlParameter("@Thumbnail", ThumbNail), _
              New SqlParameter("@Link", Link), _
              New SqlParameter("@IsActive", IsActive), _
              New SqlParameter("@ReporterId", ReporterId))
    End Sub

    Public Overrides Sub UpdateNews(ByVal Name As String, ByVal Source As String, ByVal StartDate As System.DateTime, ByVal EndDate As System.DateTime, ByVal Summary As String, ByVal Description As String, ByVal ThumbNail As String, ByVal Link As String, ByVal IsActive As Boolean, ByVal ReporterId As Integer, ByVal NewsId As Integer)
        SqlHelper.ExecuteNonQuery(connectionString, CommandType.StoredProcedure, "spUpdateNews", _
              New SqlParameter("@Name", Name), _
              New SqlParameter("@Source", Source), _
              New SqlParameter("@StartDate", StartDate), _
              New SqlParameter("@EndDate", EndDate), _
              New SqlParameter("@Summary", Summary), _
              New SqlParameter("@Description", Description), _
              New SqlParameter("@Thumbnail", ThumbNail), _
              New SqlParameter("@Link", Link), _
              New SqlParameter("@IsActive", IsActive), _
              New SqlParameter("@ReporterId", ReporterId), _
              New SqlParameter("@NewsId", NewsId))
    End Sub

    Public Overrides Sub DeleteNews(ByVal Id As Integer)
        SqlHelper.ExecuteNonQuery(connectionString, CommandType.StoredProcedure, "spDeleteNews", New SqlParameter("@Id", Id))
    End Sub

    Public Overrides Sub InsertNewsZones(ByVal NewsId As Integer, ByVal ZoneId As Integer)
        SqlHelper.ExecuteNonQuery(connectionString, CommandType.StoredProcedure, "spInsertNewsZones", _
            New SqlParameter("@NewsId", NewsId), _
            New SqlParameter("@ZoneId", ZoneId))
    End Sub

    ''' <summary>
    ''' Pairs with InsertNewsZones the way DeleteReporterZones pairs with InsertReporterZones: clear
    ''' by news id first, then add each zone link.
    ''' </summary>
    Public Overrides Sub DeleteNewsZones(ByVal NewsId As Integer)
        SqlHelper.ExecuteNonQuery(connectionString, CommandType.StoredProcedure, "spDeleteNewsZones", New SqlParameter("@NewsId", NewsId))
    End Sub

    ''' <summary>
    ''' Both values are forwarded with no range check; PageIndex 2 with PageSize 10 reaches
    ''' spGetAllNews as exactly 2 and 10, and whether 2 means the second or third page is decided by
    ''' that procedure.
    ''' </summary>
    Public Overrides Function GetAllNews(ByVal PageIndex As Integer, ByVal PageSize As Integer) As IDataReader
        Return SqlHelper.ExecuteReader(connectionString, CommandType.StoredProcedure, "spGetAllNews", _
                         New SqlParameter("@PageIndex", PageIndex), _
                         New SqlParameter("@PageSize", PageSize))
    End Function
#End Region

End Class
