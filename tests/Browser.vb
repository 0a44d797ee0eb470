' Talks to the running site as a browser does: keeps the session cookie and posts the
' page's fields back with the control that raised the postback.
Public Class Browser
    Private Shared ReadOnly Site As New Uri(If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080/"))
    Public Const Page As String = "FA_ProcedureCategoryMarking.aspx"
    Public ReadOnly Client As HttpClient
    Public Html As String = ""

    ' With a head office the browser signs in through Login.aspx and opens the page.
    Public Sub New(Optional ByVal hoCode As String = Nothing)
        Client = New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = hoCode IsNot Nothing}) With {.BaseAddress = Site}
        If hoCode IsNot Nothing Then Html = Client.GetStringAsync("Login.aspx?UserCode=U1&HoCode=" & hoCode).Result
    End Sub

    Public Function PostBack(ByVal target As String, ByVal ParamArray fields() As String) As String
        Dim form As New Dictionary(Of String, String)
        For Each tag As Match In Regex.Matches(Html, "<input\b[^>]*>")
            If Regex.IsMatch(tag.Value, "type=""(hidden|text)""") Then form(Attr(tag.Value, "name")) = WebUtility.HtmlDecode(Attr(tag.Value, "value"))
        Next
        form("__EVENTTARGET") = target
        For i = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Html = Client.PostAsync(Page, New FormUrlEncodedContent(form)).Result.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    Public Function LoadAjax(ByVal json As String) As String
        Dim response = Client.PostAsync(Page & "/LoadAjax", New StringContent(json, Text.Encoding.UTF8, "application/json")).Result
        Return Text.Json.JsonDocument.Parse(response.Content.ReadAsStringAsync().Result).RootElement.GetProperty("d").GetString()
    End Function

    Public Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        Return Regex.Match(tag, "\s" & name & "=""([^""]*)""").Groups(1).Value
    End Function

    ' The category codes of the grid's rows, in order.
    Public Function Codes() As String
        Return String.Join(" ", Regex.Matches(Html, "<td>(PC\d+)</td>").Select(Function(m) m.Groups(1).Value))
    End Function

    ' The counts on the Pending, Marked and Total buttons.
    Public Function Counts() As String
        Return String.Join("/", {"btnMarkPending", "btnMarked", "btnTotal"}.Select(Function(id) Attr(Regex.Match(Html, "<input[^>]*id=""" & id & """[^>]*>").Value, "value")))
    End Function
End Class
