Imports System
Imports System.Xml
Imports System.Web
Imports System.IO
Imports System.Collections.Specialized
Imports System.Web.Mail

Public Class Resources

       Public Sub New()
       MyBase.New()
   End Sub

   Public Function GetString(ByVal name As String) As String
		
	Dim Language as string = "default"

       Dim context As HttpContext = HttpContext.Current
       If context.User.IsInRole("1") Then
           Language = ctype(context.Items("Reporter"),Reporter).Language
	End if
		
       Return Me.GetString(name, Language)(name)

   End Function

   Public Function GetString(ByVal name As String, ByVal language As String) As NameValueCollection

       Return Me.GetResourceFile(language, language)

   End Function

   Public Function GetResourceFile(ByVal file As String, ByVal Language As String) As NameValueCollection

       Dim key As String = "Language" & "-" & Language

       ' look it up in the cache, if it isn't there load it
       Dim oResources As NameValueCollection = DataCache.GetCache(key)

       If oResources Is Nothing Then

           ' load the file
           Dim xmlResources As New XmlDocument()
           xmlResources.XmlResolver = Nothing

           Dim loadedFile As Boolean
           Try
               loadedFile = True

               xmlResources.Load(HttpContext.Current.Server.MapPath("Languages" & "/" & file & "/" & "Language" & ".resx"))
           Catch exc As Exception
               loadedFile = False
           End Try

           oResources = New NameValueCollection()

           If loadedFile Then
               ' now has been read, loop through each entry in the result file
               For Each xmlResourceEntry As XmlNode In xmlResources.SelectNodes("root/data")
                   ' load any resource data elements

                   If xmlResourceEntry.Attributes("name").Value <> "" Then

                       ' get the name\value pair for the next item in the list
                       Dim xmlValue As XmlNode

                       xmlValue = xmlResourceEntry.SelectSingleNode("value")

                       oResources.Add(xmlResourceEntry.Attributes("name").Value, xmlValue.InnerText)
                   End If
               Next


               ' Add to cache
               DataCache.AddToCache(key, oResources)
           End If
       End If

       Return oResources

   End Function

   Public Function GetSupportedLanguages() As NameValueCollection

       Dim key As String = "SupportedLanguages"

       ' look it up in the cache, if it isn't there load it
       Dim oSupportedLanguages As NameValueCollection = DataCache.GetCache(key)

       Dim di As New DirectoryInfo(HttpContext.Current.Server.MapPath("Languages" & "/"))

       If oSupportedLanguages Is Nothing Then
		
		oSupportedLanguages = new NameValueCollection()
		
		' loop through each entry in the list and add it 
		Dim currentDirectory As DirectoryInfo
		for each currentDirectory in di.GetDirectories()
			oSupportedLanguages.Add(currentDirectory.Name,currentDirectory.Name )
		Next
			
			' Add to cache
			DataCache.AddToCache(key, oSupportedLanguages)
       End If

       Return oSupportedLanguages

   End Function

End Class
