Imports System
Imports System.Collections
Imports System.Web.Caching

''' <summary>
''' A typed list of News items built on CollectionBase. The paged constructor fills it from the data
''' provider and also records a separate total that differs from Count.
''' </summary>
Public Class NewsCollection

	Inherits CollectionBase

#Region "Private Members"
	
	''' <summary>
	''' Holds the total reported by the first result set, while Count covers only the rows of the
	''' requested page. It stays 0 when that result set is empty or the parameterless constructor is
	''' used.
	''' </summary>
	private _total As integer

#End Region

#Region "Public Properties"

    Public Readonly Property Item(ByVal index As Integer) As News
        Get

            Return CType(List(index), News)
        End Get
    End Property
	
	 Public Property Total() As Integer
		Get
			Return _total
		End Get
		Set(ByVal Value As Integer)
			_total = Value
		End Set
    End Property

#End Region
	
#Region "Public Methods"

	Public sub New ()
	End Sub

	''' <summary>
	''' Reads two result sets from one reader. The first row of the first set carries "total", and
	''' the second set holds one row per news item of the requested page. Finally closes the reader
	''' even when a column conversion throws partway through.
	''' </summary>
	Public Sub New(ByVal PageIndex As Integer, ByVal PageSize As Integer)
		
		Dim dr As IDataReader = DataProvider.Instance().GetAllNews(PageIndex, PageSize)
		Try
		If dr.Read Then
			_total = CType(dr("total"),Integer)
		End If
		
		' Moves to the news rows before the item loop. Without this call the loop would keep
		' reading the total result set and try to map it as news.
		dr.NextResult()
		Do While dr.Read
			' add the item to the collection
			Me.Add(PopulateNewsFromIDataReader(dr))
		Loop

		Finally
		If Not (dr Is nothing) Then
			dr.Close()
		End If
		End Try

	End Sub

	''' <summary>
	''' Returns the index at which the item was placed, as reported by the underlying list.
	''' </summary>
	Public Function Add(ByVal value As News) As Integer
		Return MyBase.List.Add(value)
	End Function

#End Region

#Region "Private Methods"

	''' <summary>
	''' Convert.ToString turns a DBNull into an empty string, but the integer, date and boolean
	''' conversions throw on DBNull. A null in those columns therefore aborts the whole load.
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
