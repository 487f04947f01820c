Imports System
Imports System.Web
Imports System.Configuration
Imports System.Web.Caching

Imports System.Web.Mail

''' <summary>
''' Holds the site-wide settings read from the data provider and sends HTML mail using the stored
''' server, sender address and credentials.
''' </summary>
public class NewsSettings
   	
Private _companyName As String
Private _siteName As String
Private _siteUrl As String
Private _applicationUrl As String
Private _email As String
Private _mailServer As String
''' <summary>
''' When true, both SendMail overloads attach the stored user name and password to each message they
''' send.
''' </summary>
Private _requiresauthentication As Boolean
Private _mailusername As String
Private _mailpassword As String
''' <summary>
''' These two flags are only loaded and exposed here. Nothing in this class reads them.
''' </summary>
Private _notifyeditors As Boolean
Private _notifyadministrators As Boolean

Public Property CompanyName() As String
       Get
           Return _CompanyName
       End Get
       Set(ByVal Value As String)
           _CompanyName = Value
       End Set
   End Property

Public Property SiteName() As String
       Get
           Return _siteName
       End Get
       Set(ByVal Value As String)
           _SiteName = Value
       End Set
   End Property

Public Property SiteUrl() As String
       Get
           Return _SiteUrl
       End Get
       Set(ByVal Value As String)
           _SiteUrl = Value
       End Set
   End Property	

Public Property ApplicationUrl() As String
       Get
           Return _applicationUrl
       End Get
       Set(ByVal Value As String)
           _applicationUrl = Value
       End Set
   End Property

Public Property Email() As String
       Get
           Return _Email
       End Get
       Set(ByVal Value As String)
           _Email = Value
       End Set
   End Property	

Public Property mailServer() As String
       Get
           Return _mailserver
       End Get
       Set(ByVal Value As String)
           _mailserver = Value
       End Set
   End Property

Public Property RequiresAuthentication() As Boolean
       Get
           Return _requiresauthentication
       End Get
       Set(ByVal Value As Boolean)
           _requiresauthentication = Value
       End Set
   End Property

Public Property mailUsername() As String
       Get
           Return _mailusername
       End Get
       Set(ByVal Value As String)
           _mailusername = Value
       End Set
   End Property

Public Property mailPassword() As String
       Get
           Return _mailpassword
       End Get
       Set(ByVal Value As String)
           _mailpassword = Value
       End Set
   End Property

Public Property NotifyEditors() As Boolean
       Get
           Return _notifyeditors
       End Get
       Set(ByVal Value As Boolean)
           _notifyeditors = Value
       End Set
   End Property

 
Public Property NotifyAdministrators() As Boolean
       Get
           Return _notifyadministrators
       End Get
       Set(ByVal Value As Boolean)
           _notifyadministrators = Value
       End Set
   End Property

   ''' <summary>
   ''' Only the first row of the settings result is used. If there is no row, every field keeps its
   ''' default: Nothing for the strings and False for the flags. The reader is closed once the row
   ''' has been read.
   ''' </summary>
   Public Sub New()

       Dim dr As IDataReader = DataProvider.Instance().GetNewsSettings()
       If dr.Read Then
		_companyName = Convert.ToString(dr("companyname"))
		_siteName = Convert.ToString(dr("sitename"))
		_siteUrl = Convert.ToString(dr("siteurl"))
		_applicationUrl = Convert.ToString(dr("applicationurl"))
		_email = Convert.ToString(dr("email"))
		_mailserver = Convert.ToString(dr("mailserver"))
			_requiresauthentication = Convert.ToBoolean(dr("requiresauthentication"))
		_mailusername = Convert.ToString(dr("mailusername"))
		_mailpassword = Convert.ToString(dr("mailpassword"))
		_notifyeditors = Convert.ToBoolean(dr("notifyeditors"))
		_notifyadministrators = Convert.ToBoolean(dr("notifyadministrators"))
       End If
       If Not (dr Is nothing) Then
           dr.Close()
       End If

   End Sub

   ''' <summary>
   ''' Does not update this instance's fields. The object keeps the values it read at construction
   ''' until a new NewsSettings is created.
   ''' </summary>
   Public Sub UpdateNewsSettings(companyName as String,siteName As String,siteUrl as String,applicationUrl as String, email As String, mailServer As String, requiresauthentication as Boolean, MailUsername As String, MailPassword As String, notifyeditors As Boolean, notifyadministrators as Boolean)   
    
    ' The cache entry under the key "NewsSettings" is cleared before the provider writes the new
    ' values.
    DataCache.ClearCache("NewsSettings")
	
	DataProvider.Instance().UpdateNewsSettings(companyName,siteName,siteUrl,applicationUrl,email, mailServer, requiresauthentication, MailUsername, MailPassword, notifyeditors, notifyadministrators)

   End Sub


   ''' <summary>
   ''' Sends from the Email setting read at construction. A fixed HTML footer is appended to the
   ''' body before sending.
   ''' </summary>
   Public Sub SendMail(ToEmail As String, Subject As String, strBody As String)
       Dim myMessage As New MailMessage()
       myMessage.From = _email
       myMessage.To = ToEmail
       myMessage.Subject = Subject
       myMessage.BodyFormat = MailFormat.Html

       ' The concatenations change only the local parameter, because it is passed by value. The
       ' caller's string is left unchanged.
       strBody += "<br><br>**************************************************<br>"
       strBody += "QuavaNex.example - Free Asp.Net Applications<br>"
       strBody += "<a href=http://www.quavanex.example>http://www.quavanex.example</a>"

       myMessage.Body = strBody

       ' SmtpMail.SmtpServer is a shared property, so setting it affects every later send in the
       ' process, not just this message.
       SmtpMail.SmtpServer = _mailServer

       ' These CDO configuration fields set smtpauthenticate to 1, which selects basic
       ' authentication. The next two fields supply the user name and password stored in the
       ' settings.
       If _RequiresAuthentication Then
           myMessage.Fields("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = 1
           myMessage.Fields("http://schemas.microsoft.com/cdo/configuration/sendusername") = _mailUsername
           myMessage.Fields("http://schemas.microsoft.com/cdo/configuration/sendpassword") = _mailPassword
       End If

       SmtpMail.Send(myMessage)
   End Sub

   ''' <summary>
   ''' Identical to the first overload except that the sender comes from fEmail instead of the
   ''' stored Email setting. The server and credentials still come from the settings.
   ''' </summary>
   Public Sub SendMail(fEmail As String, ToEmail As String, Subject As String, strBody As String)
       Dim myMessage As New MailMessage()
       myMessage.From = fEmail
       myMessage.To = ToEmail
       myMessage.Subject = Subject
       myMessage.BodyFormat = MailFormat.Html

       strBody += "<br><br>**************************************************<br>"
       strBody += "QuavaNex.example - Free Asp.Net Applications<br>"
       strBody += "<a href=http://www.quavanex.example>http://www.quavanex.example</a>"

       myMessage.Body = strBody

       ' As in the other overload, this sets the process-wide server used by every later send.
       SmtpMail.SmtpServer = _mailServer

       If _RequiresAuthentication Then
           myMessage.Fields("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = 1
           myMessage.Fields("http://schemas.microsoft.com/cdo/configuration/sendusername") = _mailUsername
           myMessage.Fields("http://schemas.microsoft.com/cdo/configuration/sendpassword") = _mailPassword
       End If

       SmtpMail.Send(myMessage)
   End Sub
End Class
