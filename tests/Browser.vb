Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A user's browser on the running site (news.sh test starts it): it keeps its cookies and posts a
''' page's form back with the values the page holds, as a browser does.
''' </summary>
Public Class Browser
    Public Const Site As String = "http://localhost:8080/"
    Private ReadOnly _client As HttpClient

    Public Property Html As String
    Public Property Url As Uri
    ''' <summary>Where the last request was first redirected, or Nothing.</summary>
    Public Property Location As String

    Public Sub New(Optional ByVal username As String = Nothing, Optional ByVal password As String = Nothing)
        Dim handler As New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = False}
        _client = New HttpClient(handler) With {.BaseAddress = New Uri(Site), .Timeout = TimeSpan.FromMinutes(3)}
        If username IsNot Nothing Then Login(username, password)
    End Sub

    Public Function Login(ByVal username As String, ByVal password As String) As String
        [Get]("Default.aspx?mode=login")
        Return Post("cmdsubmit", "ctl00$txtusername", username, "ctl00$txtpassword", password)
    End Function

    Public Function [Get](ByVal path As String) As String
        Return Send(New HttpRequestMessage(HttpMethod.Get, path))
    End Function

    Public Function Bytes(ByVal path As String) As Byte()
        Return _client.GetByteArrayAsync(path).Result
    End Function

    Private Function Send(ByVal request As HttpRequestMessage) As String
        Location = Nothing
        Dim response As HttpResponseMessage = _client.SendAsync(request).Result
        Url = request.RequestUri
        Do While CInt(response.StatusCode) = 302
            If Location Is Nothing Then Location = response.Headers.Location.OriginalString
            Url = New Uri(New Uri(Site), response.Headers.Location.OriginalString)
            If Url.Host <> "localhost" Then Exit Do
            response = _client.GetAsync(Url).Result
        Loop
        Html = response.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    ''' <summary>The values the form holds now: hidden and text inputs, ticked boxes, text areas and chosen options.</summary>
    Public Function FormValues() As List(Of KeyValuePair(Of String, String))
        Dim values As New List(Of KeyValuePair(Of String, String))
        For Each input As Match In Regex.Matches(Html, "<input(?:[^>""]|""[^""]*"")*>")
            Dim type As String = Attribute(input.Value, "type")
            Dim name As String = Attribute(input.Value, "name")
            If name Is Nothing OrElse input.Value.Contains("disabled") Then Continue For
            If type = "hidden" OrElse type = "text" OrElse type = "password" OrElse (type = "checkbox" AndAlso input.Value.Contains("checked")) Then
                values.Add(New KeyValuePair(Of String, String)(name, If(Attribute(input.Value, "value"), If(type = "checkbox", "on", ""))))
            End If
        Next
        For Each area As Match In Regex.Matches(Html, "<textarea[^>]*name=""([^""]+)""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
            values.Add(New KeyValuePair(Of String, String)(area.Groups(1).Value, Regex.Replace(WebUtility.HtmlDecode(area.Groups(2).Value), "^\r?\n", "")))
        Next
        For Each list As Match In Regex.Matches(Html, "(<select[^>]*name=""([^""]+)""[^>]*>)(.*?)</select>", RegexOptions.Singleline)
            Dim tag As String = list.Groups(1).Value
            If tag.Contains("disabled") Then Continue For
            Dim choices As MatchCollection = Regex.Matches(list.Groups(3).Value, "<option[^>]*selected[^>]*>")
            ' A single list with nothing chosen sends its first option.
            If choices.Count = 0 AndAlso Not tag.Contains("multiple") Then choices = Regex.Matches(list.Groups(3).Value, "<option[^>]*>")
            For Each choice As Match In choices
                values.Add(New KeyValuePair(Of String, String)(list.Groups(2).Value, Attribute(choice.Value, "value")))
                If Not tag.Contains("multiple") Then Exit For
            Next
        Next
        Return values
    End Function

    ''' <summary>
    ''' Clicks the control's button: posts the form with its values, the given name and value pairs
    ''' put in their place (a value of Nothing leaves the field out, an array picks several options).
    ''' </summary>
    Public Function Post(ByVal button As String, ByVal ParamArray changes() As Object) As String
        Dim values As List(Of KeyValuePair(Of String, String)) = FormValues()
        For i As Integer = 0 To changes.Length - 1 Step 2
            Dim name As String = CStr(changes(i))
            values.RemoveAll(Function(v) v.Key = name)
            For Each item As Object In If(TypeOf changes(i + 1) Is String(), CType(changes(i + 1), String()), New Object() {changes(i + 1)})
                If item IsNot Nothing Then values.Add(New KeyValuePair(Of String, String)(name, CStr(item)))
            Next
        Next
        values.Add(New KeyValuePair(Of String, String)(ButtonName(button), "x"))
        Return Send(New HttpRequestMessage(HttpMethod.Post, FormAction()) With {.Content = New FormUrlEncodedContent(values)})
    End Function

    ''' <summary>Posts the form as multipart data, with one file.</summary>
    Public Function PostFile(ByVal button As String, ByVal field As String, ByVal fileName As String, ByVal contentType As String, ByVal content() As Byte) As String
        Dim form As New MultipartFormDataContent()
        For Each pair In FormValues()
            form.Add(New StringContent(pair.Value), pair.Key)
        Next
        Dim file As New ByteArrayContent(content)
        file.Headers.ContentType = New Headers.MediaTypeHeaderValue(contentType)
        form.Add(file, field, fileName)
        form.Add(New StringContent("x"), ButtonName(button))
        Return Send(New HttpRequestMessage(HttpMethod.Post, FormAction()) With {.Content = form})
    End Function

    Private Function ButtonName(ByVal id As String) As String
        Return Regex.Match(Html, "name=""([^""]*\$" & id & ")""").Groups(1).Value
    End Function

    Private Function FormAction() As String
        Return WebUtility.HtmlDecode(Regex.Match(Html, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
    End Function

    ''' <summary>The text of the element with this id, or Nothing.</summary>
    Public Function Text(ByVal id As String) As String
        Dim found As Match = Regex.Match(Html, "id=""" & id & """[^>]*>(.*?)</", RegexOptions.Singleline)
        Return If(found.Success, found.Groups(1).Value, Nothing)
    End Function

    ''' <summary>The name of the grid's tick box whose tooltip is this id.</summary>
    Public Function CheckBox(ByVal id As String) As String
        Return Regex.Match(Html, "title=""" & id & """><input[^>]*name=""([^""]+)""").Groups(1).Value
    End Function

    ''' <summary>The value of the named input.</summary>
    Public Function Value(ByVal name As String) As String
        Return FormValues().Find(Function(v) v.Key = name).Value
    End Function

    Private Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        Dim found As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
        Return If(found.Success, WebUtility.HtmlDecode(found.Groups(1).Value), Nothing)
    End Function

    ''' <summary>The mails to this address holding this text that the local SMTP server has received.</summary>
    Public Shared Function MailsTo(ByVal address As String, ByVal text As String) As String()
        Dim received As String = File.ReadAllText(Environment.GetEnvironmentVariable("NEWS_SMTP_LOG"))
        Return received.Split("MESSAGE FOLLOWS").Where(Function(m) m.Contains("To: <" & address & ">") AndAlso m.Contains(text)).ToArray()
    End Function
End Class
