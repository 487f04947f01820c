''' <summary>
''' Loads the user control named by the template of the zone numbered by "z" into the Template
''' placeholder, but only when both "z" and "n" are numeric.
''' </summary>
Public Class DetailsNews
    Inherits BasePage
    Protected WithEvents Template As System.Web.UI.WebControls.PlaceHolder

    Public Sub Page_Load(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles MyBase.Load

        If IsNumeric(Request.Params("z")) And IsNumeric(Request.Params("n")) Then

            Dim Z As New Zone(CType(Request.Params("z"), Integer))
            Template.Controls.Add(LoadControl("~/Template/" & Z.Template))

        End If

    End Sub
End Class
