' Keeps error messages in XML files under the Logs folder beside the current request's page.
' LoadLog reads a file into a table, WriteLog appends a message element with a fresh GUID id, and
' DeleteLog removes a message by that id. Each method reloads the file and saves it again, and
' none keeps state between calls.
Imports System.Web
Imports System.Xml

Public Class Log

    Private _errorType As String
    Private _description As String
    Private _errorDate As String

#Region " Properties "
    Public Property ErrorType() As String
        Get
            Return _errorType
        End Get
        Set(ByVal Value As String)
            _errorType = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal Value As String)
            _description = Value
        End Set
    End Property

    Public Property ErrorDate() As String
        Get
            Return _errorDate
        End Get
        Set(ByVal Value As String)
            _errorDate = Value
        End Set
    End Property
#End Region

#Region " Constructor "
    'Initialization
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region " Methods "
    ' Loads xml file and returns a data table
    Public Shared Function LoadLog(ByVal filename As String) As DataTable
        Dim xmlDoc As New XmlDataDocument
        ' ReadXml infers the table layout from the file's elements.
        xmlDoc.DataSet.ReadXml(HttpContext.Current.Server.MapPath("Logs/" & filename))

        ' With no inferred table the caller gets Nothing rather than an empty table; otherwise
        ' only the first table is returned.
        If xmlDoc.DataSet.Tables.Count < 1 Then
            Return Nothing
        Else
            Return xmlDoc.DataSet.Tables(0)
        End If
    End Function

    'Writes a log
    Public Shared Sub WriteLog(ByVal filename As String, ByVal errorType As String, ByVal description As String, ByVal errorDate As String)
        Dim xmlDoc As New XmlDocument

        xmlDoc.Load(HttpContext.Current.Server.MapPath("Logs/" & filename))

        Dim attrId As XmlAttribute = xmlDoc.CreateAttribute("id")
        attrId.InnerText = Guid.NewGuid.ToString
        ' Item finds the document's root element only when it is named messages; the new message
        ' is appended to that element.
        Dim messagesNode As XmlElement = xmlDoc.Item("messages")

        Dim xmlChildNode As XmlElement = xmlDoc.CreateElement("message")
        Dim xmlErrorType As XmlElement = xmlDoc.CreateElement("error")
        Dim xmlDescription As XmlElement = xmlDoc.CreateElement("description")
        Dim xmlErrorDate As XmlElement = xmlDoc.CreateElement("date")

        xmlChildNode.SetAttributeNode(attrId)

        xmlErrorType.InnerText = errorType
        xmlDescription.InnerText = description
        ' The date text is day.month.year, then two spaces, then hour:minute:second on a 24-hour
        ' clock with no zero padding, so nine minutes past shows as 9; CDate parses errorDate
        ' using the current culture and throws InvalidCastException on text it cannot read.
        xmlErrorDate.InnerText = Day(CDate(errorDate)) & "." & Month(CDate(errorDate)) & "." & Year(CDate(errorDate)) & "  " & Hour(CDate(errorDate)) & ":" & Minute(CDate(errorDate)) & ":" & Second(CDate(errorDate))

        xmlChildNode.AppendChild(xmlErrorType)
        xmlChildNode.AppendChild(xmlDescription)
        xmlChildNode.AppendChild(xmlErrorDate)
        messagesNode.AppendChild(xmlChildNode)

        xmlDoc.Save(HttpContext.Current.Server.MapPath("Logs/" & filename))
    End Sub

    'Deletes a log
    Public Shared Sub DeleteLog(ByVal id As String)
        Dim xmlDoc As New XmlDocument
        ' Deletion always works on Log.xml.resources, whatever file name WriteLog was given.
        xmlDoc.Load(HttpContext.Current.Server.MapPath("Logs/Log.xml.resources"))
        Dim logNode As XmlNode = Nothing

        ' Only direct children of the root that carry an id are checked, and the first match wins.
        For Each candidate As XmlNode In xmlDoc.DocumentElement.SelectNodes("./message[@id]")
            If candidate.Attributes("id").Value = id Then
                logNode = candidate
                Exit For
            End If
        Next
        ' When no message has the id, the file is neither changed nor saved.
        If Not logNode Is Nothing Then
            xmlDoc.DocumentElement.RemoveChild(logNode)
            xmlDoc.Save(HttpContext.Current.Server.MapPath("Logs/Log.xml.resources"))
        End If
    End Sub
#End Region

End Class
