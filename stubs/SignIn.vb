' Stand-in for the site's sign-in page, served at ~/Login.aspx: it asks for no password. It puts
' the UserCode and HoCode it is given into the session and sends the user on to the blood stock
' situation page; with no UserCode it shows a form that asks for both.
Imports System.Web
Imports System.Web.SessionState

Public Class SignIn
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        If context.Request("UserCode") = "" Then
            context.Response.Write("<form>UserCode <input name='UserCode'/> HoCode <input name='HoCode'/> <input type='submit' value='Sign in'/></form>")
            Return
        End If
        context.Session("UserCode") = context.Request("UserCode")
        context.Session("HoCode") = context.Request("HoCode")
        context.Response.Redirect("~/BloodBank/BloodStockSituation.aspx")
    End Sub

End Class
