' Serves a page that maps the procedure categories of the current head office (Session "HoCode")
' to accounts. Three count buttons, for pending, marked and total, each hold a row count set by
' FillMarkedStatus, and each one picks which list FillRepeater binds to grdMarking. hdnAttrId
' remembers the chosen list across postbacks, so paging, search, clear and save can rebind that
' same list through FillRepeaterByStatus. LoadAjax is a shared page method that returns HTML
' lookup lists of accounts or bill counters, with ScriptArg and HighlightText encoding their
' values.
Imports System.Data
Imports System.Web.UI.WebControls
Imports Cylaza.Mediware.CAS.Domain
Imports System.Web.Services
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Drawing.Color

Partial Class FA_ProcedureCategoryMarking
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' These helpers are created again for each request because the page object is rebuilt on every
    ''' postback; the shared LoadAjax makes its own copies since it has no page instance.
    ''' </summary>
    Dim _genFun As New GenFunction
    Dim _FAInterfaceBLL As New FAInterfaceBLL

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            ' CheckSession runs on every request before any other work.
            _genFun.CheckSession()
            If Not IsPostBack Then

                ' The prompt and hidden sections are set only on the first load, and the grid
                ' stays unbound until a button handler binds it.
                txtSel.Value = "--select bill counter--"
                _genFun.RunScript(Me, "SetVisibility('N')", True)

            End If
        Catch ex As Exception
            _genFun.AddToLogFile("FA_ProcedureCategoryMarking: Page_Load:" & ex.Message, Nothing, "", "")
        End Try

    End Sub

    Protected Sub btnMarkPending_ServerClick(sender As Object, e As System.EventArgs) Handles btnMarkPending.ServerClick
        Try
            ' Paging is reset before binding so that a page index left over from another list
            ' cannot point past the new list's pages.
            grdMarking.PageIndex = 0
            ' True with no "ALL" is the same argument set that FillMarkedStatus uses for the
            ' pending count.
            FillRepeater(True)
            _genFun.RunScript(Me, "SetActiveButtonClass('btnMarkPending');", True)
            ' hdnAttrId records the active list so FillRepeaterByStatus can rebind it later, and
            ' the search box is cleared because this list was loaded without a keyword.
            hdnAttrId.Value = "btnMarkPending"
            txtSearch.Value = Nothing
        Catch ex As Exception
            _genFun.AddToLogFile("FA_ProcedureCategoryMarking: btnMarkPending_ServerClick:" & ex.Message, Nothing, "", "")
        End Try
    End Sub

    Protected Sub btnMarked_ServerClick(sender As Object, e As System.EventArgs) Handles btnMarked.ServerClick
        Try
            grdMarking.PageIndex = 0
            ' False with no "ALL" matches the marked count in FillMarkedStatus.
            FillRepeater(False)
            _genFun.RunScript(Me, "SetActiveButtonClass('btnMarked');", True)
            hdnAttrId.Value = "btnMarked"
            txtSearch.Value = Nothing
        Catch ex As Exception
            _genFun.AddToLogFile("FA_ProcedureCategoryMarking: btnMarked_ServerClick:" & ex.Message, Nothing, "", "")
        End Try
    End Sub

    Protected Sub btnTotal_ServerClick(sender As Object, e As System.EventArgs) Handles btnTotal.ServerClick
        Try
            grdMarking.PageIndex = 0
            ' False with "ALL" matches the total count in FillMarkedStatus.
            FillRepeater(False, "ALL")
            _genFun.RunScript(Me, "SetActiveButtonClass('btnTotal');", True)
            hdnAttrId.Value = "btnTotal"
            txtSearch.Value = Nothing
        Catch ex As Exception
            _genFun.AddToLogFile("FA_ProcedureCategoryMarking: btnTotal_ServerClick:" & ex.Message, Nothing, "", "")
        End Try
    End Sub

    Protected Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.ServerClick
        Try
            ' Only the rows whose account was chosen are kept: SelectAccount fills their hidden
            ' account code.
            Dim _saved As Integer = 0
            ' Only the rows of the grid page now shown are visited, and DataKeys is indexed by the
            ' same RowIndex to get each row's key.
            For Each _row As GridViewRow In grdMarking.Rows
                Dim _accountCode As String = CType(_row.FindControl("hdnAccountCode"), HtmlInputHidden).Value
                If _accountCode <> "" Then
                    _FAInterfaceBLL.SaveProcedureCategoryMapping(Session("HoCode"), grdMarking.DataKeys(_row.RowIndex).Value, _accountCode)
                    _saved += 1
                End If
            Next
            ' Counts are refreshed before rebinding so the buttons include the rows just saved,
            ' and rebinding keeps the active list and the current search keyword.
            FillMarkedStatus()
            FillRepeaterByStatus(txtSearch.Value)
            ' If two rows had account codes, two mappings are saved and the success message shows;
            ' with none filled, nothing is saved and the warning shows.
            If _saved = 0 Then
                _genFun.RunScript(Me, "ShowError('Warning','Choose an account to save');", False)
            Else
                _genFun.RunScript(Me, "ShowError('Success','Marking saved');", False)
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("FA_ProcedureCategoryMarking: btSave_Click:" & ex.Message, Nothing, "", "")
            _genFun.RunScript(Me, "ShowError('Error','Marking not saved');", False)
        End Try
    End Sub

    Protected Sub grdMarking_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdMarking.PageIndexChanging
        Try
            ' The new index has to be set before rebinding, or DataBind would show the old page
            ' again.
            grdMarking.PageIndex = e.NewPageIndex
            FillRepeaterByStatus(txtSearch.Value)
        Catch ex As Exception
            _genFun.AddToLogFile("FA_ProcedureCategoryMarking: grdMarking_PageIndexChanging:" & ex.Message, Nothing, "", "")
        End Try
    End Sub

    Protected Sub btnView_ServerClick(sender As Object, e As System.EventArgs) Handles btnView.ServerClick
        Try
            FillRepeaterByStatus(txtSearch.Value)
        Catch ex As Exception
            _genFun.AddToLogFile("FA_ProcedureCategoryMarking: btnView_ServerClick:" & ex.Message, Nothing, "", "")
        End Try
    End Sub

    Protected Sub btnClear_ServerClick(sender As Object, e As System.EventArgs) Handles btnClear.ServerClick
        Try
            txtSearch.Value = Nothing
            grdMarking.PageIndex = 0
            FillRepeaterByStatus(txtSearch.Value)
        Catch ex As Exception
            _genFun.AddToLogFile("FA_ProcedureCategoryMarking: btnClear_ServerClick:" & ex.Message, Nothing, "", "")
        End Try
    End Sub

    Protected Sub btnFillDataCaller_ServerClick(sender As Object, e As System.EventArgs) Handles btnFillDataCaller.ServerClick
        Try
            ' Acts as the full refresh, running counts first, then the pending list, then
            ' visibility chosen from those counts.
            FillMarkedStatus()
            grdMarking.PageIndex = 0
            FillRepeater(True)
            _genFun.RunScript(Me, "SetActiveButtonClass('btnMarkPending');", True)
            hdnAttrId.Value = "btnMarkPending"
            txtSearch.Value = Nothing
            ' An empty or zero total gives mode 'N', zero pending with some marked gives 'T', and
            ' anything else gives 'A'; for example, pending 0 and marked 5 picks 'T'.
            If btnTotal.Value = "" Or btnTotal.Value = "0" Then
                _genFun.RunScript(Me, "SetVisibility('N');", True)
            ElseIf btnMarkPending.Value = 0 AndAlso btnMarked.Value > 0 Then
                _genFun.RunScript(Me, "SetVisibility('T');", True)

            Else
                _genFun.RunScript(Me, "SetVisibility('A');", True)
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("FA_ProcedureCategoryMarking: btnFillDataCaller_ServerClick:" & ex.Message, Nothing, "", "")
        End Try
    End Sub

    <WebMethod()> _
    Public Shared Function LoadAjax(ByVal paramData As Dictionary(Of String, String)) As String

        Dim _FAInterfaceBLL As New FAInterfaceBLL
        Dim _DataTable As DataTable
        Dim _html As New StringBuilder
        Dim _genFun As New GenFunction
        Try
            ' Len of a missing session value is 0, so an absent UserCode returns a Session Expired
            ' list instead of data.
            If Len(System.Web.HttpContext.Current.Session("UserCode")) <= 0 Then
                _html.AppendLine("<Ul>")
                _html.AppendLine("<li><a><span style='color:red'>Session Expired</span></a><li>")
                _html.AppendLine("</Ul>")
                Return _html.ToString()
            End If

            ' A Type other than Account or Counter matches no case, and an empty string is
            ' returned.
            Select Case paramData("Type")

                Case "Account"

                    _DataTable = _FAInterfaceBLL.GetAccountMaster(paramData("sFilter"))
                    If _DataTable.Rows.Count > 0 Then
                        _html.AppendLine("<Ul>")
                    End If
                    For Each _dRow As DataRow In _DataTable.Rows
                        ' Each item passes the description, the account code unquoted as a number,
                        ' and the requesting control id to SelectAccount; values in the javascript
                        ' href go through ScriptArg and the visible text through HighlightText.
                        _html.AppendLine("<li><a href=""javascript:SelectAccount('" & ScriptArg(_dRow("CACC_DESC").ToString()) & "'," & _dRow("NACC_CODE") & ",'" & ScriptArg(paramData("CtrlId")) & "');"">" & HighlightText(_dRow("CACC_DESC").ToString(), paramData("sFilter"), "<span style='color:red'>") & "</a></li>")
                    Next

                    If _DataTable.Rows.Count > 0 Then
                        _html.AppendLine("</Ul>")
                    Else
                        ' When nothing matches, a single No Data Found item is returned, so the
                        ' client never gets an empty list for this type.
                        _html.AppendLine("<Ul>")
                        _html.AppendLine("<li><a><span style='color:red'>No Data Found</span></a><li>")
                        _html.AppendLine("</Ul>")
                    End If


                Case "Counter"

                    _DataTable = _FAInterfaceBLL.GetBillCounterMaster(paramData("sFilter"))
                    If _DataTable.Rows.Count > 0 Then
                        _html.AppendLine("<Ul class='ulProc'>")
                    End If
                    For Each _dRow As DataRow In _DataTable.Rows
                        ' Counter items pass the description, bill counter code, OU code and
                        ' control id to SelectBillCounter, all as quoted strings, and the
                        ' highlight uses a plain span styled by the ulProc and liProc classes.
                        _html.AppendLine("<li class='liProc'><a href=""javascript:SelectBillCounter('" & ScriptArg(_dRow("BCC_DESC").ToString()) & "','" & ScriptArg(_dRow("BC_CODE").ToString()) & "', '" & ScriptArg(_dRow("OU_CODE").ToString()) & "', '" & ScriptArg(paramData("CtrlId")) & "');"">" & HighlightText(_dRow("BCC_DESC").ToString(), paramData("sFilter"), "<span>") & "</a></li>")
                    Next

                    If _DataTable.Rows.Count > 0 Then
                        _html.AppendLine("</Ul>")
                    Else
                        _html.AppendLine("<Ul id='ulSelProc'>")
                        _html.AppendLine("<li id='liSelProc'><a><span style='color:red'>No Data Found</span></a><li>")
                        _html.AppendLine("</Ul>")
                    End If


            End Select

            Return _html.ToString()

        Catch ex As Exception
            _genFun.AddToLogFile("Failed to LoadAjax :" + ex.Message, Nothing, "", "")

            ' Failures are logged and the caller receives this fixed text instead of HTML.
            Return "Error Happens"
        End Try


    End Function

    Private Shared Function ScriptArg(ByVal value As String) As String
        Return System.Web.HttpUtility.HtmlAttributeEncode(System.Web.HttpUtility.JavaScriptStringEncode(value).Replace("%", "\u0025"))
    End Function

    Private Shared Function HighlightText(ByVal text As String, ByVal filter As String, ByVal openTag As String) As String
        Dim _sb As New StringBuilder
        Dim _last As Integer = 0
        ' Escaping the filter makes characters such as "." or "(" match literally. Matching
        ' ignores case, and each hit is written as the matched text, so "Cardiology" with filter
        ' "card" renders as "<span>Card</span>iology". An empty filter matches at every position
        ' and adds an empty span around each character.
        For Each _m As Match In Regex.Matches(text, Regex.Escape(filter), RegexOptions.IgnoreCase)
            ' Both the text between matches and the matched text are HTML-encoded, so only openTag
            ' and the closing span reach the output as markup, which is why openTag must open a
            ' span.
            _sb.Append(System.Web.HttpUtility.HtmlEncode(text.Substring(_last, _m.Index - _last)))
            _sb.Append(openTag).Append(System.Web.HttpUtility.HtmlEncode(_m.Value)).Append("</span>")
            _last = _m.Index + _m.Length
        Next
        ' Whatever follows the last match, or the whole text when nothing matched, is appended
        ' encoded.
        _sb.Append(System.Web.HttpUtility.HtmlEncode(text.Substring(_last)))
        Return _sb.ToString()
    End Function

    Public Sub FillRepeater(ByVal typ As Boolean, Optional ByVal all As String = "", Optional ByVal strKeywd As String = Nothing)
        Try
            ' Session HoCode scopes the rows, while typ, all and strKeywd pass straight through; a
            ' result with no rows binds Nothing so the grid shows its empty state.
            Dim _datatable As DataTable = _FAInterfaceBLL.GetProcedureCategoryMapping(Session("HoCode"), typ, all, strKeywd)

            If _datatable.Rows.Count > 0 And Not IsNothing(_datatable) Then

                grdMarking.DataSource = _datatable
                grdMarking.DataBind()

            Else

                grdMarking.DataSource = Nothing
                grdMarking.DataBind()

            End If

        Catch ex As Exception
            ' Errors are logged with the method name and request URL and are not rethrown, so the
            ' grid stays as it was last bound.
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Sub

    Public Sub FillMarkedStatus()

        Try
            Dim _dtMapping As DataTable
            Dim _dtMappingMarked As DataTable
            Dim _dtMappingTotal As DataTable
            ' Three queries without a keyword give the button counts: pending (True), marked
            ' (False) and total (False, "ALL"); btnFillDataCaller later reads these values to
            ' choose visibility.
            _dtMapping = _FAInterfaceBLL.GetProcedureCategoryMapping(Session("HoCode"), True, "", "")

            btnMarkPending.Value = _dtMapping.Rows.Count

            _dtMappingMarked = _FAInterfaceBLL.GetProcedureCategoryMapping(Session("HoCode"), False, "", "")
            btnMarked.Value = _dtMappingMarked.Rows.Count

            _dtMappingTotal = _FAInterfaceBLL.GetProcedureCategoryMapping(Session("HoCode"), False, "ALL", "")
            btnTotal.Value = _dtMappingTotal.Rows.Count

            ' A zero total also shows a warning here, in addition to whatever visibility mode the
            ' caller sets.
            If btnTotal.Value = 0 Then
                _genFun.RunScript(Me, "ShowError('Warning','No data Found');", False)
            End If

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Sub

    Protected Function DateNULLcheck(ByVal ObjDate As Object) As String
        ' DBNull yields an empty string, and any other value is converted with CDate and formatted
        ' as dd/MM/yyyy by GetDateString.
        If IsDBNull(ObjDate) Then
            Return System.String.Empty
        Else
            Return _genFun.GetDateString(CDate(ObjDate), "dd/MM/yyyy")
        End If
    End Function

    Public Sub FillRepeaterByStatus(Optional ByVal strKeywd As String = Nothing)
        Try
            ' hdnAttrId comes back from the client on postback, so the last chosen list survives;
            ' an empty or unrecognised value binds nothing and leaves the grid as it is.
            Dim _status As String = hdnAttrId.Value
            If _status = "btnMarkPending" Then
                FillRepeater(True, , strKeywd)
                _genFun.RunScript(Me, "SetActiveButtonClass('btnMarkPending');", True)
                hdnAttrId.Value = "btnMarkPending"
            ElseIf _status = "btnMarked" Then
                FillRepeater(False, , strKeywd)
                _genFun.RunScript(Me, "SetActiveButtonClass('btnMarked');", True)
                hdnAttrId.Value = "btnMarked"
            ElseIf _status = "btnTotal" Then
                FillRepeater(False, "ALL", strKeywd)
                _genFun.RunScript(Me, "SetActiveButtonClass('btnTotal');", True)
                hdnAttrId.Value = "btnTotal"
            End If


        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    Protected Function TrimString(obj As Object, Len As Integer) As String
        ' DBNull gives an empty string, and text longer than Len after trimming is cut to its
        ' first Len characters, for example "Cardiology" with Len 4 gives "Card".
        If IsDBNull(obj) Then
            Return System.String.Empty
        ElseIf obj.ToString.Trim.Length > Len Then
            Return obj.ToString.Substring(0, Len)
        Else
            Return obj.ToString
        End If
    End Function
End Class
