' Static helpers over the ASP.NET application cache: store an object under a key with a 20-minute
' absolute expiry, a dependency object or a watched file, then read or remove it by key.
Imports System.Web
Imports System.Web.Caching

Public Class DataCache

    ' AddToUserCache
    Public Shared Sub AddToCache(ByVal Key As String, ByVal Obj As Object)
        Dim Cache As Cache = HttpContext.Current.Cache
        ' The entry expires 20 minutes after insertion, and TimeSpan.Zero turns sliding expiry
        ' off, so reads do not extend it.
        Cache.Insert(Key, Obj, Nothing, DateTime.Now.AddMinutes(20), TimeSpan.Zero)
    End Sub

    ' AddToUserCache
    Public Shared Sub AddToCache(ByVal Key As String, ByVal Obj As Object, ByVal ObjDependency As CacheDependency)
        Dim Cache As Cache = HttpRuntime.Cache
        Cache.Insert(Key, Obj, ObjDependency)
    End Sub

    Public Shared Sub AddToCache(ByVal Key As String, ByVal Obj As Object, ByVal File As String)
        Dim Cache As Cache = HttpRuntime.Cache
        ' The virtual path is mapped to a disk file, and editing that file evicts the entry.
        Dim cd As New CacheDependency(HttpContext.Current.Server.MapPath(File))
        Cache.Insert(Key, Obj, cd)
    End Sub

    ' Clear Cache
    Public Shared Sub ClearCache(ByVal CacheValue As String)
        Dim Cache As Cache = HttpRuntime.Cache
        If Not Cache Is Nothing Then
            Cache.Remove(CacheValue)
        End If
    End Sub

    ' GetCache
    Public Shared Function GetCache(ByVal key As String) As Object
        Dim Cache As Cache = HttpRuntime.Cache
        If IsNothing(Cache(key)) Then
            ' A missing or expired key gives Nothing.
            Return Nothing
        Else
            Return Cache(key)
        End If
    End Function

End Class
