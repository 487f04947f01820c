Imports System
Imports System.Collections
Imports System.Web.Caching

    
''' <summary>
''' A typed list of Reporter items. The parameterless constructor loads every reporter, while the
''' Boolean overload builds an empty list whatever value it is given.
''' </summary>
Public Class ReporterCollection

        Inherits CollectionBase

#Region "Public Methods"

        ' Indexer 
        Public Readonly Property Item(ByVal index As Integer) As Reporter
            Get

                Return CType(List(index), Reporter)
            End Get
        End Property

        ' Constructor
        Public Sub New()
            ' One row per reporter is read. Each row is mapped by PopulateReportersFromIDataReader
            ' and appended in the order the reader returns it.
            Dim dr As IDataReader = DataProvider.Instance().GetAllReporters()
            Do While dr.Read
                ' add the item to the collection
                Me.Add(PopulateReportersFromIDataReader(dr))
            Loop
            If Not (dr Is nothing) Then
                dr.Close()
            End If

        End Sub

        ' Overloaded constructor
        Public Sub New(ByVal LoadAllUsers As Boolean)

            ' without parameters it loads all Reporters
        End Sub

        Public Function Add(ByVal value As Reporter) As Integer
            Return MyBase.List.Add(value)
        End Function

        ''' <summary>
        ''' Ignores the contents of the instance it is called on and returns a new list. That list
        ''' is created with the Boolean constructor so it starts empty, rather than first loading
        ''' every reporter.
        ''' </summary>
        Public Function GetAllAdministrators() As ReporterCollection

            ' create the collection container
            Dim colReporters As New ReporterCollection(False)
            ' Rows from the administrators query are mapped with the same column set as the full
            ' reporter list.
            Dim dr As IDataReader = DataProvider.Instance().GetAllAdministrators()
            Do While dr.Read
                ' add the item to the collection
                colReporters.Add(PopulateReportersFromIDataReader(dr))
            Loop
            If Not (dr Is nothing) Then
                dr.Close()
            End If

            ' The returned list is separate from the calling instance, which is not modified.
            Return colReporters

        End Function
		
		 ''' <summary>
		 ''' Follows the same pattern as GetAllAdministrators but uses the editors query. It
		 ''' likewise returns a new list and leaves the calling instance unchanged.
		 ''' </summary>
		 Public Function GetAllEditors() As ReporterCollection

            ' create the collection container
            Dim colReporters As New ReporterCollection(False)
            Dim dr As IDataReader = DataProvider.Instance().GetAllEditors()
            Do While dr.Read
                ' add the item to the collection
                colReporters.Add(PopulateReportersFromIDataReader(dr))
            Loop
            If Not (dr Is nothing) Then
                dr.Close()
            End If

            Return colReporters

        End Function

#End Region

#Region "Private Methods"

	''' <summary>
	''' Maps the ten reporter columns; ReporterZones is left as the empty collection set by
	''' Reporter's constructor. A DBNull in "id" throws, while DBNull in a string column becomes an
	''' empty string.
	''' </summary>
	Private Function PopulateReportersFromIDataReader(ByVal dr As IDataRecord) As Reporter

		' create a new Reporter object
		Dim objReporter As New Reporter()

		objReporter.Id = Convert.ToInt32( dr("id") )
		objReporter.Name = Convert.ToString( dr("name") )
		objReporter.Email = Convert.ToString( dr("email") )
		objReporter.Username = Convert.ToString( dr("username") )
		objReporter.Password = Convert.ToString( dr("password") )
		objReporter.Status = Convert.ToString( dr("status") )
		objReporter.Signature = Convert.ToString( dr("signature") )
		objReporter.Phone = Convert.ToString( dr("phone") )
		objReporter.Address = Convert.ToString( dr("address") )
		objReporter.Language = Convert.ToString( dr("language") )

		return objReporter

	End Function

#End Region

End Class

    ''' <summary>
    ''' A single reporter record together with the zones assigned to it. Its write methods pass
    ''' their parameters straight to the data provider and leave the object's own fields untouched.
    ''' </summary>
    Public Class Reporter


#Region "Private Members"
	private _id As Integer
	Private _name As String
	Private _email As String
	Private _username As String
	Private _password As String
	Private _status As String
	Private _signature As String
	Private _phone As String
	Private _address As String
	Private _language As String
	''' <summary>
	''' Both constructors set this to an empty ZoneCollection through the Boolean overload, which
	''' skips loading every zone. It is therefore not Nothing after construction.
	''' </summary>
	Private _reporterzones as ZoneCollection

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

	Public Property Email() As String
		Get
			Return _Email
		End Get
		Set(ByVal Value As String)
			_Email = Value
		End Set
	End Property

	Public Property Username() As String
		Get
			Return _Username
		End Get
		Set(ByVal Value As String)
			_Username = Value
		End Set
	End Property

	Public Property Password() As String
		Get
			Return _Password
		End Get
		Set(ByVal Value As String)
			_Password = Value
		End Set
	End Property

	Public Property Status() As String
		Get
			Return _Status
		End Get
		Set(ByVal Value As String)
			_Status = Value
		End Set
	End Property

	Public Property Signature() As String
		Get
			Return _Signature
		End Get
		Set(ByVal Value As String)
			_Signature = Value
		End Set
	End Property

	Public Property Phone() As String
		Get
			Return _Phone
		End Get
		Set(ByVal Value As String)
			_Phone = Value
		End Set
	End Property

	Public Property Address() As String
		Get
			Return _Address
		End Get
		Set(ByVal Value As String)
			_Address = Value
		End Set
	End Property

	Public Property Language() As String
		Get
			Return _Language
		End Get
		Set(ByVal Value As String)
			_Language = Value
		End Set
	End Property
	
	Public Property ReporterZones() As ZoneCollection
		Get
			Return _reporterzones
		End Get
		Set(ByVal Value As ZoneCollection)
			_reporterzones = Value
		End Set
	End Property

#End Region

#Region "Constructors"

	Public Sub New()
		_reporterzones = New ZoneCollection(False)
	End Sub

    ''' <summary>
    ''' Reads two result sets. The first row of the first set holds the reporter columns, and the
    ''' second set lists the assigned zones with "zoneid" and "name". If the id matches no row, the
    ''' fields keep their defaults, but the zone set is still read.
    ''' </summary>
    Public Sub New(ByVal id As Integer)
		 _reporterzones = New ZoneCollection(False)
		 Dim dr As IDataReader = DataProvider.Instance().GetReporterById(id)
        If dr.Read Then
				_Id = Convert.ToInt32( dr("id") )
				_Name = Convert.ToString( dr("name") )
				_Email = Convert.ToString( dr("email") )
				_Username = Convert.ToString( dr("username") )
				_Password = Convert.ToString( dr("password") )
				_Status = Convert.ToString( dr("status") )
				_Signature = Convert.ToString( dr("signature") )
				_Phone = Convert.ToString( dr("phone") )
				_Address = Convert.ToString( dr("address") )
				_Language = Convert.ToString( dr("language") )
        End If

		' Advances to the zone result set. Without this call the loop would continue on the
		' reporter result and map reporter rows as zones.
		dr.NextResult
		Do While dr.Read
			' add the item to the collection
			_reporterzones.Add(PopulateReporterZonesFromIDataReader(dr))
		Loop

        If Not (dr Is nothing) Then
            dr.Close()
        End If

    End Sub

#End Region

#Region "Public Methods"

	''' <summary>
	''' Uses only its parameters and neither reads nor sets this instance's properties. Any Reporter
	''' instance, even an empty one, can call it.
	''' </summary>
	Public Sub InsertReporter(ByVal Name As String,ByVal Email As String,ByVal Username As String,ByVal Password As String,ByVal Status As String,ByVal Signature As String,ByVal Phone As String,ByVal Address As String,ByVal Language As String)

		DataProvider.Instance().InsertReporter(Name, Email, Username, Password, Status, Signature, Phone, Address, Language)

	End Sub

	''' <summary>
	''' The id comes last, in the same position the provider call expects.
	''' </summary>
	Public Sub UpdateReporter(ByVal Name As String,ByVal Email As String,ByVal Username As String,ByVal Password As String,ByVal Status As String,ByVal Signature As String,ByVal Phone As String,ByVal Address As String,ByVal Language As String, ByVal Id As Integer)

		DataProvider.Instance().UpdateReporter(Name, Email, Username, Password, Status, Signature, Phone, Address, Language, Id)

	End Sub

	Public Sub DeleteReporter(ByVal id As Integer)

		DataProvider.Instance().DeleteReporter(id)

	End Sub
	
    ''' <summary>
    ''' Records one link between a reporter and a zone per call.
    ''' </summary>
    Public Sub InsertReporterZones(ByVal ReporterId as Integer,ByVal ZoneId as Integer)

		DataProvider.Instance().InsertReporterZones( ReporterId, ZoneId )

	End Sub
	
	 ''' <summary>
	 ''' Takes only the reporter id, unlike InsertReporterZones, which also takes a zone id.
	 ''' </summary>
	 Public Sub DeleteReporterZones(ByVal ReporterId as Integer)

		DataProvider.Instance().DeleteReporterZones( ReporterId )

	End Sub
	
	#End Region

#Region "Private Methods"

	''' <summary>
	''' Zones built here carry only Id, taken from the "zoneid" column, and Name. Their other
	''' settings stay at defaults, and each one gets its own empty NewsCollection from Zone's
	''' constructor.
	''' </summary>
	Private Function PopulateReporterZonesFromIDataReader(ByVal dr As IDataRecord) As Zone

		' create a new zone object
		Dim objZone As New Zone()
		objZone.Id = Convert.ToInt32( dr("zoneid") )
		objZone.Name = Convert.ToString( dr("name") )

		return objZone

	End Function
#End Region
	
	''' <summary>
	''' Returns the provider's integer result unchanged. What that value means is decided by the
	''' provider.
	''' </summary>
	Public Function LoginReporter(ByVal Username As String, ByVal Password As String) As Integer

        Return DataProvider.Instance().LoginReporter(Username, Password)

    End Function

End Class
