Imports System.Web.SessionState

' Stand-in for the larger program's sign-in page, mapped to Login.aspx in Web.config.
' Login.aspx?UserCode=...&HoCode=... keeps both in the session and opens the marking page;
' there is no password and no check.
Public Class LoginStub
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        context.Session("UserCode") = context.Request.QueryString("UserCode")
        context.Session("HoCode") = context.Request.QueryString("HoCode")
        context.Response.Redirect("FA_ProcedureCategoryMarking.aspx")
    End Sub
End Class
