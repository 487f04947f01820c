Imports System
Imports System.Collections
Imports System.Web.Caching

''' <summary>
''' A typed list of Zone items. The parameterless constructor loads every zone, while the Boolean
''' overload leaves the list empty whatever value it is given; Reporter relies on that empty form.
''' </summary>
Public Class ZoneCollection

        Inherits CollectionBase

#Region "Public Methods"

        ' Indexer 
        Public Readonly Property Item(ByVal index As Integer) As Zone
            Get

                Return CType(List(index), Zone)
            End Get
        End Property

	' Constructor
	Public Sub New()
		' Each zone row is mapped and appended in reader order. The Finally block closes the
		' reader even if a conversion throws partway through the loop.
		Dim dr As IDataReader = DataProvider.Instance().GetAllZones()
		Try
		Do While dr.Read
			' add the item to the collection
			Me.Add(PopulateZonesFromIDataReader(dr))
		Loop
		Finally
		If Not (dr Is nothing) Then
			dr.Close()
		End If
		End Try

	End Sub

	' Overloaded constructor
	Public Sub New(ByVal LoadAllZones As Boolean)

		' without parameters it loads all Zones
	End Sub

	''' <summary>
	''' Returns the index at which the zone was placed in the underlying list.
	''' </summary>
	Public Function Add(ByVal value As Zone) As Integer
		Return MyBase.List.Add(value)
	End Function

#End Region

#Region "Private Methods"

	''' <summary>
	''' Maps every zone setting column but no news. Each Zone built here gets its own empty
	''' NewsCollection from Zone's parameterless constructor.
	''' </summary>
	Private Function PopulateZonesFromIDataReader(ByVal dr As IDataRecord) As Zone

		' create a new zone object
		Dim objZone As New Zone()
		objZone.Id = Convert.ToInt32( dr("id") )
		objZone.Name = Convert.ToString( dr("name") )
		objZone.Description = Convert.ToString( dr("description") )
		objZone.NewsNumber = Convert.ToInt32( dr("newsnumber") )
		objZone.Template = Convert.ToString( dr("template") )
		objZone.FontName = Convert.ToString( dr("fontname") )
		objZone.FontSize = Convert.ToInt32( dr("fontsize") )
		objZone.FontColor = Convert.ToString( dr("fontcolor") )
		objZone.RssEnabled = Convert.ToBoolean( dr("rssenabled") )

		return objZone

	End Function

#End Region

End Class
