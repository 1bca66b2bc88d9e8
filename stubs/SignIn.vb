' Stand-in for the hospital's sign-in, which is outside this project: no password, no user list.
' It keeps the UserCode and HoCode it is given in the session and sends the browser on to the page.
Imports System.Web
Imports System.Web.SessionState

Public Class SignInStandIn
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim userCode As String = context.Request("UserCode"), hoCode As String = context.Request("HoCode")
        If String.IsNullOrEmpty(userCode) OrElse String.IsNullOrEmpty(hoCode) Then
            context.Response.Write("<form method=""get"">UserCode <input name=""UserCode"" /> HoCode <input name=""HoCode"" /> <input type=""submit"" value=""Sign in"" /></form>")
            Return
        End If
        context.Session("UserCode") = userCode
        context.Session("HoCode") = hoCode
        context.Response.Redirect("CrossMatchMarking.aspx")
    End Sub

End Class
