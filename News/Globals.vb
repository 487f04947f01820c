Option Strict On
Option Explicit On 
''' <summary>
''' Module members are shared across the whole application and can be used without qualifying them
''' by the module name. These fields are public and writable, so any caller can change them at run
''' time.
''' </summary>
Public Module Globals
    'Public constants related to the product
	Public ProductName As String = "NEWS.NET "
	Public ProductCopyright As String = "Copyright (c)2004 - All Rights Reserved<br />Website : <a class=""linkcopy"" href=""http://www.quavanex.example"">www.quavanex.example</a> / E-mail : <a href=""mailto:info@quavanex.example"" class=""linkcopy"">info@quavanex.example</a>"
	Public ProductVersion As String = "0.1.0.0"
	Public ProductDescription As String = "The Complete News Management Application"
	Public Author As String = "<a href=""mailto:zentevo.mivaren@mail.example"">Zentevo Mivaren</a>"
	Public WebSiteUrl As String = "http://www.quavanex.example"

    ''' <summary>
    ''' Reads the field each time it is called, so a run-time change to ProductName is what this
    ''' returns.
    ''' </summary>
    Public Function GetProductName() As String
        Return ProductName
    End Function
End Module
