' Fills the label's text with numbered links to the news listing pages. The links are built once,
' in the constructor, from the total count reported by a NewsCollection.
Imports System
Imports System.Web.UI.WebControls
Imports News.Component
Public Class Pager

    Inherits Label
#Region "Properties"
    Private _page As String
    'PageName
    Public Property PageName() As String
        Get
            Return _page
        End Get
        Set(ByVal Value As String)
            _page = Value
        End Set
    End Property
#End Region
#Region "Constructor"
    Public Sub New()
        Dim ncColl As New NewsCollection(0, 0)
        Dim total, pageCount, i As Integer
        total = ncColl.Total
        pageCount = 0

        If total > 0 Then
            ' Each page holds 25 items, rounded up, so a total of 51 gives 3 pages.
            pageCount = CInt(Math.Ceiling(total / 25))

        End If


        ' A zero total skips this loop and leaves the text without links.
        For i = 1 To pageCount
            Text &= "<a href=Default.aspx?mode=news&page=" & CStr(i) & ">" & CStr(i) & "</a> "
        Next
    End Sub
#End Region

End Class
