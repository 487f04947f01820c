Public Class [Global]
    Inherits System.Web.HttpApplication

    Sub Application_Start(ByVal Sender As Object, ByVal E As EventArgs)
        Log.WriteLog("Log.xml.resources", "Application starting", "Application start to work", Now)
    End Sub

    Sub Application_BeginRequest(ByVal Sender As Object, ByVal E As EventArgs)
        ' One NewsSettings object is built and cached for the whole application. Each request gets
        ' the same object through Context.Items.
        Dim Settings As NewsSettings = CType(DataCache.GetCache("NewsSettings"), NewsSettings)
        If Settings Is Nothing Then
            'Set to cache
            Settings = New NewsSettings
            DataCache.AddToCache("NewsSettings", Settings)
        End If

        'Set settings to this httpcontext so we can access this information per page
        Context.Items.Add("NewsSettings", Settings)
    End Sub

    ''' <summary>
    ''' The user id is the number after the first "-" in the authenticated name, e.g. "name-42"
    ''' gives 42.
    ''' </summary>
    Sub Application_AuthenticateRequest(ByVal Sender As Object, ByVal E As EventArgs)
        'Set roles for current user
        If Request.IsAuthenticated = True Then
            Dim myRole As String

            'Get user from authentication
            Dim UserID As Integer = CInt(Mid(Context.User.Identity.Name, InStr(Context.User.Identity.Name, "-") + 1))

            'Set reporter object to this httpcontext so we can access this information per page
            Dim myReporter As Reporter = New Reporter(UserID)

            'Add roles
            Select Case myReporter.Status
                ' Levels are cumulative, so a role test for "1" passes for every status and "3"
                ' passes only for Administrator.
                Case "Administrator"
                    myRole = "1,2,3"
                Case "Editor"
                    myRole = "1,2,"
                Case "Reporter"
                    myRole = "1,"
            End Select

            ' The trailing comma adds an empty role, e.g. "1,2," splits into {"1", "2", ""}.
            Dim strRoles() As String = Split(myRole, ",")

            'Set identity and principal
            Dim Identity As New System.Security.Principal.GenericIdentity(UserID)
            Dim Principal As New System.Security.Principal.GenericPrincipal(Identity, strRoles)
            ' Later IsInRole checks in the pages see these numeric roles instead of those of the
            ' forms identity.
            Context.User = Principal

            'Set other objects, sure you could use the cache but this is quicker and less code is need as its calling storing data with the current user object in a property
            Context.Items.Add("Reporter", myReporter)
        End If
    End Sub

    Sub Application_Error(ByVal Sender As Object, ByVal E As EventArgs)
        Dim myError As Exception = Server.GetLastError
        Dim myResources As New Resources

        'Log error
        Log.WriteLog("Log.xml.resources", myResources.GetString("txtglobalapperror"), GetExceptionInfo(myError), Now)
    End Sub

    Sub Application_End(ByVal Sender As Object, ByVal E As EventArgs)
    End Sub

    Function GetExceptionInfo(ByVal e As Exception) As String
        ' Walks to the innermost exception, so only the root cause's stack trace is logged.
        Do Until (e.InnerException Is Nothing)
            e = e.InnerException
        Loop

        GetExceptionInfo = e.StackTrace
    End Function
End Class
