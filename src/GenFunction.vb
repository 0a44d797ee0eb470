Imports System.IO

Namespace Cylaza.Mediware.CAS.Domain
    Public Class GenFunction

        ' Sends a caller without a signed-in user to the sign-in page.
        Public Sub CheckSession()
            If Len(HttpContext.Current.Session("UserCode")) <= 0 Then
                HttpContext.Current.Response.Redirect("Login.aspx")
            End If
        End Sub

        ' Runs the script in the browser after a load, a postback or a partial postback.
        ' A unique script gets its own key; the others share the page's one message key. The
        ' ";" ends a script that has none, because the page writes its scripts one after another.
        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal unique As Boolean)
            ScriptManager.RegisterStartupScript(page, page.GetType(), If(unique, script, "Message"), script & ";", True)
        End Sub

        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal module1 As String, ByVal module2 As String)
            Dim _line As String = Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message
            If ex IsNot Nothing Then _line &= " " & ex.ToString()
            File.AppendAllText(HttpContext.Current.Server.MapPath(ConfigurationManager.AppSettings("LogFile")), _line & Environment.NewLine)
        End Sub

        Public Function GetDateString(ByVal value As Date, ByVal format As String) As String
            Return value.ToString(format, Globalization.CultureInfo.InvariantCulture)
        End Function

    End Class
End Namespace
