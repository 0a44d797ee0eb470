' One test a job of the marking page, run against the started site (run.sh test).
Public Class PageTests
    ''' <summary>
    ''' The first ten pending categories of HO01 in code order, which is the grid's first page,
    ''' since the Total list below also stops at ten rows while its count is 16.
    ''' </summary>
    Private Const FirstPending As String = "PC03 PC04 PC11 PC12 PC13 PC14 PC15 PC16 PC17 PC18"

    ''' <summary>
    ''' Builds the JSON body that LoadAjax posts; type picks the counter or account lookup and
    ''' ctrlId names the box the results fill. Values go in unescaped, so they must hold no quote or
    ''' backslash.
    ''' </summary>
    Private Shared Function Filter(ByVal type As String, ByVal text As String, ByVal ctrlId As String) As String
        Return "{""paramData"":{""Type"":""" & type & """,""sFilter"":""" & text & """,""CtrlId"":""" & ctrlId & """}}"
    End Function

    <Fact>
    Public Sub OpenPage_SignedOutGoesToLogin_SignedInAsksForCounter()
        ' A Browser made without a head office neither signs in nor follows redirects, so the 302
        ' itself is checked.
        Dim response = New Browser().Client.GetAsync(Browser.Page).Result
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Assert.EndsWith("/Login.aspx", response.Headers.Location.ToString())
        ' With a head office the sign-in redirects are followed, so Html is the marking page
        ' itself.
        Dim html = New Browser("HO01").Html
        Assert.Contains("value=""--select bill counter--""", html)
        Assert.Contains("SetVisibility('N')", html)
    End Sub

    <Fact>
    Public Sub FindBillCounter_HighlightsMatches_AndReportsErrors()
        Dim b As New Browser("HO01")
        ' The lookup matches case-insensitively, so "CASUALTY" finds "Casualty Counter" and the
        ' span keeps the stored casing.
        Dim found = b.LoadAjax(Filter("Counter", "CASUALTY", "txtSel"))
        Assert.Contains("SelectBillCounter('Casualty Counter','BC02', 'OU01', 'txtSel');""><span>Casualty</span> Counter</a>", found)
        Assert.DoesNotContain("Main OP", found)
        Assert.Contains("No Data Found", b.LoadAjax(Filter("Counter", "zzz", "txtSel")))
        ' A body without sFilter and CtrlId must give the fixed error text.
        Assert.Equal("Error Happens", b.LoadAjax("{""paramData"":{""Type"":""Counter""}}"))
        ' A fresh Browser carries no session cookie, so the lookup reports an expired session.
        Assert.Contains("Session Expired", New Browser().LoadAjax(Filter("Counter", "c", "txtSel")))
    End Sub

    ''' <summary>
    ''' Counts read pending/marked/total, so HO01 gives 14 + 2 = 16. The visibility letter follows
    ''' the counts: A with pending rows, T with only marked ones, N with none, which also shows the
    ''' warning.
    ''' </summary>
    <Theory>
    <InlineData("HO01", "14/2/16", "A")>
    <InlineData("HO02", "0/2/2", "T")>
    <InlineData("HO09", "0/0/0", "N")>
    Public Sub ChooseCounter_FillsCountsAndPendingList(ByVal hoCode As String, ByVal counts As String, ByVal visibility As String)
        Dim b As New Browser(hoCode)
        b.PostBack("btnFillDataCaller", "txtSel", "Main OP Counter", "hdnBillCtrCode", "BC01", "hdnOutletCode", "OU01")
        Assert.Equal(counts, b.Counts())
        Assert.Contains("SetVisibility('" & visibility & "')", b.Html)
        Assert.Equal(visibility = "N", b.Html.Contains("ShowError('Warning','No data Found')"))
        ' The list shown after choosing a counter is the pending one, which only HO01 has rows
        ' for.
        Assert.Equal(If(hoCode = "HO01", FirstPending, ""), b.Codes())
    End Sub

    <Theory>
    <InlineData("btnMarkPending", FirstPending)>
    <InlineData("btnMarked", "PC01 PC02")>
    <InlineData("btnTotal", "PC01 PC02 PC03 PC04 PC11 PC12 PC13 PC14 PC15 PC16")>
    Public Sub ListButton_ShowsItsListAndHighlightsItself(ByVal button As String, ByVal codes As String)
        Dim b As New Browser("HO01")
        b.PostBack(button)
        Assert.Equal(codes, b.Codes())
        Assert.Contains("SetActiveButtonClass('" & button & "')", b.Html)
        ' Account 4002 with its marked date is a marked row, so it shows in every list but
        ' Pending.
        Assert.Equal(button <> "btnMarkPending", Regex.IsMatch(b.Html, "<td>4002</td><td><input[^>]*value=""Radiology Income"".*?</td><td>02/11/2026</td>"))
    End Sub

    <Fact>
    Public Sub Search_NarrowsTheListShown()
        Dim b As New Browser("HO01")
        b.PostBack("btnTotal")
        ' The search narrows the list that is active (Total) rather than switching lists.
        b.PostBack("btnView", "txtSearch", "radio")
        Assert.Equal("PC01", b.Codes())
        Assert.Contains("SetActiveButtonClass('btnTotal')", b.Html)
    End Sub

    <Fact>
    Public Sub Clear_ShowsTheWholeList()
        Dim b As New Browser("HO01")
        b.PostBack("btnMarked")
        b.PostBack("btnView", "txtSearch", "radio")
        ' Clear empties the search box and restores the full Marked list, PC01 and PC02.
        b.PostBack("btnClear")
        Assert.Equal("PC01 PC02", b.Codes())
        Assert.Equal("", Browser.Attr(Regex.Match(b.Html, "<input[^>]*id=""txtSearch""[^>]*>").Value, "value"))
    End Sub

    <Fact>
    Public Sub Paging_StaysInsideTheSearch()
        Dim b As New Browser("HO01")
        b.PostBack("btnMarkPending")
        b.PostBack("btnView", "txtSearch", "lab")
        ' "Page$2" is the event argument the grid pages by; its second page must still hold only
        ' rows matching "lab".
        b.PostBack("grdMarking", "__EVENTARGUMENT", "Page$2")
        Assert.Equal("PC21 PC22", b.Codes())
    End Sub

    <Fact>
    Public Sub FindAccount_ListsAccountsForTheRowsBox()
        Dim b As New Browser("HO01")
        b.PostBack("btnMarkPending")
        ' Each row's account box gets its own id, read from the page and passed as CtrlId so the
        ' results fill that box.
        Dim box = Browser.Attr(Regex.Match(b.Html, "<input[^>]*txtAccount[^>]*>").Value, "id")
        Dim found = b.LoadAjax(Filter("Account", "pharm", box))
        Assert.Contains("SelectAccount('Pharmacy Sales',4004,'" & box & "');"">", found)
        Assert.Contains("<span style='color:red'>Pharm</span>acy Sales", found)
        Assert.DoesNotContain("Radiology", found)
    End Sub

    <Fact>
    Public Sub Save_MarksTheChosenAccount()
        Dim b As New Browser("HO03")
        b.PostBack("btnFillDataCaller")
        Assert.Equal("1/1/2", b.Counts())
        ' The hidden account field's name is read from the page; posting 4005 in it moves HO03
        ' from 1/1/2 to 0/2/2.
        Dim hidden = Browser.Attr(Regex.Match(b.Html, "<input[^>]*hdnAccountCode[^>]*>").Value, "name")
        b.PostBack("btSave", hidden, "4005")
        Assert.Equal("0/2/2", b.Counts())
        Assert.Contains("ShowError('Success','Marking saved')", b.Html)
        b.PostBack("btnMarked")
        ' The saved row carries today's date in dd/MM/yyyy.
        Assert.Matches("<td>PC01</td><td>Consultation</td><td>4005</td><td><input[^>]*value=""Consultation Fees"".*?</td><td>" & Date.Today.ToString("dd/MM/yyyy") & "</td>", b.Html)
    End Sub

    <Fact>
    Public Sub Save_WithNothingChosen_ChangesNothing()
        Dim b As New Browser("HO03")
        b.PostBack("btnFillDataCaller")
        b.PostBack("btnTotal")
        ' Counts and grid are kept to show that a save with no account leaves both as they were.
        Dim counts = b.Counts(), grid = Regex.Match(b.Html, "<table.*</table>", RegexOptions.Singleline).Value
        b.PostBack("btSave")
        Assert.Equal(counts, b.Counts())
        Assert.Equal(grid, Regex.Match(b.Html, "<table.*</table>", RegexOptions.Singleline).Value)
        Assert.Contains("ShowError('Warning','Choose an account to save')", b.Html)
    End Sub
End Class
