Imports System
Imports System.Web.Caching

''' <summary>
''' A zone's display settings plus an optional list of its news. There are three constructors: an
''' empty one, one that loads the settings by id, and one that loads the settings and the zone's
''' news by id.
''' </summary>
Public Class Zone

#Region "Private Members"
	private _id As Integer
	Private _name As String
	private _description As String
	Private _newsNumber As Integer
	Private _template As String
	private _fontName As String
	private _fontsize As Integer
	Private _fontcolor As String
	Private _rssenabled As Boolean
	''' <summary>
	''' Every constructor sets this to a NewsCollection made with the parameterless constructor, so
	''' it is not Nothing after construction. It stays empty unless the two-argument constructor
	''' fills it.
	''' </summary>
	Private _zonenews As NewsCollection

#End Region

#Region "Public Properties"

	Public Property Id() As Integer
		Get
			Return _Id
		End Get
		Set(ByVal Value As Integer)
			_Id = Value
		End Set
	End Property

	Public Property Name() As String
		Get
			Return _Name
		End Get
		Set(ByVal Value As String)
			_Name = Value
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
	
	Public Property NewsNumber() As Integer
		Get
			Return _newsnumber
		End Get
		Set(ByVal Value As Integer)
			_newsNumber = Value
		End Set
	End Property

	Public Property Template() As String
		Get
			Return _template
		End Get
		Set(ByVal Value As String)
			_template = Value
		End Set
	End Property
	
	Public Property FontName() As String
		Get
			Return _fontname
		End Get
		Set(ByVal Value As String)
			_fontname = Value
		End Set
	End Property
	
	Public Property FontSize() As Integer
		Get
			Return _fontsize
		End Get
		Set(ByVal Value As Integer)
			_fontsize = Value
		End Set
	End Property
	
	Public Property FontColor() As String
		Get
			Return _fontcolor 
		End Get
		Set(ByVal Value As String)
			_fontcolor = Value
		End Set
	End Property
	
	Public Property RssEnabled() As Boolean
		Get
			Return _rssenabled
		End Get
		Set(ByVal Value As Boolean)
			_rssenabled = Value
		End Set
	End Property
	
	Public Property ZoneNews() As NewsCollection
		Get
			Return _zonenews
		End Get
		Set(ByVal Value As NewsCollection)
			_zonenews = Value
		End Set
	End Property

#End Region

#Region "Constructors"

	Public Sub New()
		_zonenews = New NewsCollection()
	End Sub

	''' <summary>
	''' Only the first row is read. If the id matches nothing, Id stays 0 and the other fields keep
	''' their defaults. Finally closes the reader even when a conversion throws.
	''' </summary>
	Public Sub New(ByVal id As Integer)
		_zonenews = New NewsCollection()
       	
		Dim dr As IDataReader = DataProvider.Instance().GetZoneById(id)
		Try
        If dr.Read Then
			_Id = Convert.ToInt32( dr("id") )
			_Name = Convert.ToString( dr("name") )
			_Description = Convert.ToString( dr("description") )
			_NewsNumber = Convert.ToInt32( dr("newsnumber") )
			_Template = Convert.ToString( dr("template") )
			_FontName = Convert.ToString( dr("fontname") )
			_FontSize = Convert.ToInt32( dr("fontsize") )
			_FontColor = Convert.ToString( dr("fontcolor") )
			_RssEnabled = Convert.ToBoolean( dr("rssenabled") )
        End If
		Finally
        If Not (dr Is nothing) Then
            dr.Close()
        End If
		End Try

    End Sub
	
	 ''' <summary>
	 ''' The LoadZoneNews argument is not consulted. The provider is called with True in every case,
	 ''' and the news rows are loaded regardless.
	 ''' </summary>
	 Public Sub New(ByVal id As Integer, ByVal LoadZoneNews As Boolean)
		_zonenews = New NewsCollection()
       	
		Dim dr As IDataReader = DataProvider.Instance().GetZoneById(id,True)
		Try
        If dr.Read Then
			_Id = Convert.ToInt32( dr("id") )
			_Name = Convert.ToString( dr("name") )
			_Description = Convert.ToString( dr("description") )
			_NewsNumber = Convert.ToInt32( dr("newsnumber") )
			_Template = Convert.ToString( dr("template") )
			_FontName = Convert.ToString( dr("fontname") )
			_FontSize = Convert.ToInt32( dr("fontsize") )
			_FontColor = Convert.ToString( dr("fontcolor") )
			_RssEnabled = Convert.ToBoolean( dr("rssenabled") )
        End If
		
		' Moves to the second result set, which holds the zone's news rows. Without this call the
		' loop would stay on the settings result.
		dr.NextResult()
		
		' Each news row is mapped and appended to _zonenews in the order the reader returns it.
		Do While dr.Read
				' add the item to the collection
				_zonenews.Add(PopulateNewsFromIDataReader(dr))
			Loop

		Finally
        If Not (dr Is nothing) Then
            dr.Close()
        End If
		End Try

    End Sub

#End Region

#Region "Public Methods"

	''' <summary>
	''' Uses only its parameters and leaves this instance's fields unchanged.
	''' </summary>
	Public Sub InsertZone(ByVal Name As String, ByVal Description As String, ByVal NewsNumber As Integer,ByVal Template As String,ByVal FontName As String,ByVal FontSize As Integer,ByVal FontColor As String, ByVal RssEnabled As Boolean)

		DataProvider.Instance().InsertZone(Name, Description, NewsNumber, Template, FontName, FontSize, FontColor, RssEnabled)

	End Sub

	''' <summary>
	''' The id comes last, matching the order of the provider call.
	''' </summary>
	Public Sub UpdateZone(ByVal Name As String,ByVal Description As String, ByVal NewsNumber As Integer,ByVal Template As String,ByVal FontName As String,ByVal FontSize As Integer,ByVal FontColor As String, ByVal RssEnabled As Boolean, ByVal id As Integer)

		DataProvider.Instance().UpdateZone(Name, Description, NewsNumber, Template, FontName, FontSize, FontColor, RssEnabled, id)

	End Sub

	''' <summary>
	''' Deletes by the given id, not by this instance's Id.
	''' </summary>
	Public Sub DeleteZone(ByVal Id As Integer)

		DataProvider.Instance().DeleteZone(Id)

	End Sub

#End Region

#Region "Private Methods"

	''' <summary>
	''' Uses the same column mapping as NewsCollection's private method of the same name. A change
	''' to the news columns must be made in both places.
	''' </summary>
	Private Function PopulateNewsFromIDataReader(ByVal dr As IDataRecord) As News
	
	' create a new News object
		Dim objNews As New News()

		objNews.Id = Convert.ToInt32( dr("id") )
		objNews.Name = Convert.ToString( dr("name") )
		objNews.Source = Convert.ToString( dr("source") )
		objNews.StartDate = Convert.ToDateTime( dr("startdate") )
		objNews.EndDate = Convert.ToDateTime( dr("enddate") )
		objNews.Summary = Convert.ToString( dr("summary") )
		objNews.Description = Convert.ToString( dr("description") )
		objNews.Thumbnail = Convert.ToString( dr("thumbnail") )
		objNews.Link = Convert.ToString( dr("link") )
		objNews.IsActive = Convert.ToBoolean( dr("isactive") )
		objNews.Clicks = Convert.ToInt32( dr("clicks") )
		objNews.ReporterId = Convert.ToInt32( dr("reporterid") )
		
		return objNews

	End Function
	
#End Region

End Class
