' Represents one news item and loads it from the shared DataProvider. The Id constructor reads the
' news row and then its zone list from a second result set, filling NewsZones; the zone-and-news
' constructor fills only the news fields. The data-access methods forward straight to the provider
' and neither read nor change this object's fields, so an instance has to be reloaded to see their
' effect.
Imports System
Imports System.Data

Public Class News
    Private _id As Integer
    Private _name As String
    Private _source As String
    Private _startdate As Date
    Private _enddate As Date
    Private _summary As String
    Private _description As String
    Private _thumbnail As String
    Private _link As String
    Private _isactive As Boolean
    Private _clicks As Integer
    Private _reporterid As Integer

    ''' <summary>
    ''' Starts as an empty collection, so NewsZones is never Nothing unless a caller sets it.
    ''' </summary>
    Private _newszones As New ZoneCollection(False)

    Public Property Id() As Integer
        Get
            Return _id
        End Get
        Set(ByVal Value As Integer)
            _id = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property

    Public Property Source() As String
        Get
            Return _source
        End Get
        Set(ByVal Value As String)
            _source = Value
        End Set
    End Property

    Public Property StartDate() As Date
        Get
            Return _startdate
        End Get
        Set(ByVal Value As Date)
            _startdate = Value
        End Set
    End Property

    Public Property EndDate() As Date
        Get
            Return _enddate
        End Get
        Set(ByVal Value As Date)
            _enddate = Value
        End Set
    End Property

    Public Property Summary() As String
        Get
            Return _summary
        End Get
        Set(ByVal Value As String)
            _summary = Value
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

    Public Property Thumbnail() As String
        Get
            Return _thumbnail
        End Get
        Set(ByVal Value As String)
            _thumbnail = Value
        End Set
    End Property

    Public Property Link() As String
        Get
            Return _link
        End Get
        Set(ByVal Value As String)
            _link = Value
        End Set
    End Property

    Public Property IsActive() As Boolean
        Get
            Return _isactive
        End Get
        Set(ByVal Value As Boolean)
            _isactive = Value
        End Set
    End Property

    Public Property Clicks() As Integer
        Get
            Return _clicks
        End Get
        Set(ByVal Value As Integer)
            _clicks = Value
        End Set
    End Property

    Public Property ReporterId() As Integer
        Get
            Return _reporterid
        End Get
        Set(ByVal Value As Integer)
            _reporterid = Value
        End Set
    End Property

    Public Property NewsZones() As ZoneCollection
        Get
            Return _newszones
        End Get
        Set(ByVal Value As ZoneCollection)
            _newszones = Value
        End Set
    End Property

    ''' <summary>
    ''' Leaves every field at its default, for callers that fill the properties themselves.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads the news row, then moves to the next result set for zones; if the first read finds no
    ''' row, the fields stay at their defaults with Id 0, and any zone rows are still added.
    ''' </summary>
    Public Sub New(ByVal Id As Integer)
        Dim dr As IDataReader = DataProvider.Instance().GetNewsById(Id)
        Try
        If dr.Read() Then
            PopulateNewsFromIDataReader(dr)
        End If

        ' NextResult is called even when no news row was found, and it skips any unread rows of
        ' the first set.
        dr.NextResult()
        While dr.Read()
            _newszones.Add(PopulateNewsZonesFromIDataReader(dr))
        End While

        Finally
        ' The Finally block closes the reader whether population succeeds or a conversion throws.
        If Not dr Is Nothing Then
            dr.Close()
        End If
        End Try
    End Sub

    ''' <summary>
    ''' The zone id comes first and the news id second, matching the provider call; only the first
    ''' row is used, and NewsZones stays empty.
    ''' </summary>
    Public Sub New(ByVal ZoneId As Integer, ByVal NewsId As Integer)
        Dim dr As IDataReader = DataProvider.Instance().GetNewsByIdAndZoneId(ZoneId, NewsId)
        If dr.Read() Then
            PopulateNewsFromIDataReader(dr)
        End If

        If Not dr Is Nothing Then
            dr.Close()
        End If
    End Sub

#Region "Data Access"
    ''' <summary>
    ''' Writes a new row from the arguments alone; this object's fields, Id included, are left
    ''' untouched.
    ''' </summary>
    Public Sub InsertNews(ByVal Name As String, ByVal Source As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Summary As String, ByVal Description As String, ByVal ThumbNail As String, ByVal Link As String, ByVal IsActive As Boolean, ByVal ReporterId As Integer)
        DataProvider.Instance().InsertNews(Name, Source, StartDate, EndDate, Summary, Description, ThumbNail, Link, IsActive, ReporterId)
    End Sub

    Public Sub UpdateNews(ByVal Name As String, ByVal Source As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Summary As String, ByVal Description As String, ByVal ThumbNail As String, ByVal Link As String, ByVal IsActive As Boolean, ByVal ReporterId As Integer, ByVal NewsId As Integer)
        DataProvider.Instance().UpdateNews(Name, Source, StartDate, EndDate, Summary, Description, ThumbNail, Link, IsActive, ReporterId, NewsId)
    End Sub

    Public Sub DeleteNews(ByVal Id As Integer)
        DataProvider.Instance().DeleteNews(Id)
    End Sub

    ''' <summary>
    ''' Adds one news-to-zone link per call; DeleteNewsZones takes only the news id, so it cannot
    ''' remove a single zone link.
    ''' </summary>
    Public Sub InsertNewsZones(ByVal NewsId As Integer, ByVal ZoneId As Integer)
        DataProvider.Instance().InsertNewsZones(NewsId, ZoneId)
    End Sub

    Public Sub DeleteNewsZones(ByVal NewsId As Integer)
        DataProvider.Instance().DeleteNewsZones(NewsId)
    End Sub

#End Region

#Region "Helper Functions"
    ''' <summary>
    ''' Column names must match the provider's result set exactly; DBNull in a text column becomes
    ''' an empty string through Convert.ToString, while DBNull in the date, integer or flag columns
    ''' makes Convert throw InvalidCastException.
    ''' </summary>
    Private Sub PopulateNewsFromIDataReader(ByVal dr As IDataRecord)
        _id = Convert.ToInt32(dr("id"))
        _name = Convert.ToString(dr("name"))
        _source = Convert.ToString(dr("source"))
        _startdate = Convert.ToDateTime(dr("startdate"))
        _enddate = Convert.ToDateTime(dr("enddate"))
        _summary = Convert.ToString(dr("summary"))
        _description = Convert.ToString(dr("description"))
        _thumbnail = Convert.ToString(dr("thumbnail"))
        _link = Convert.ToString(dr("link"))
        _isactive = Convert.ToBoolean(dr("isactive"))
        _clicks = Convert.ToInt32(dr("clicks"))
        _reporterid = Convert.ToInt32(dr("reporterid"))
    End Sub

    ''' <summary>
    ''' Builds a Zone carrying only Id and Name, from the zoneid and name columns; its other
    ''' properties keep their defaults.
    ''' </summary>
    Private Function PopulateNewsZonesFromIDataReader(ByVal dr As IDataRecord) As Zone
        Dim oZone As New Zone

        oZone.Id = Convert.ToInt32(dr("zoneid"))
        oZone.Name = Convert.ToString(dr("name"))

        Return oZone
    End Function
#End Region

End Class
