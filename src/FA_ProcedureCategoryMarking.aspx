<%@ Page Language="C#" AutoEventWireup="false" Inherits="FA_ProcedureCategoryMarking" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Procedure Category Marking</title>
    <style>
        body { font-family: Arial, sans-serif; font-size: 13px; }
        .drop { position: absolute; background: #fff; border: 1px solid #999; max-height: 200px; overflow: auto; }
        .drop ul { list-style: none; margin: 0; padding: 0; }
        .drop li a { display: block; padding: 3px 6px; cursor: pointer; }
        .drop li span { font-weight: bold; }
        .active { background: #36c; color: #fff; }
        table { border-collapse: collapse; margin-top: 8px; }
        td, th { border: 1px solid #ccc; padding: 3px 6px; }
    </style>
    <script>
        function SetVisibility(mode) {
            document.getElementById('divCounts').style.display = mode == 'N' ? 'none' : '';
            document.getElementById('divList').style.display = mode == 'A' ? '' : 'none';
        }
        function SetActiveButtonClass(id) {
            ['btnMarkPending', 'btnMarked', 'btnTotal'].forEach(function (b) {
                document.getElementById(b).className = b == id ? 'active' : '';
            });
        }
        function ShowError(title, message) {
            alert(title + ': ' + message);
        }
        // Lists what matches the box's text under it (Type "Counter" or "Account").
        function Find(box, type) {
            PageMethods.LoadAjax({ Type: type, sFilter: box.value, CtrlId: box.id }, function (html) {
                var drop = document.getElementById('divDrop'), r = box.getBoundingClientRect();
                drop.innerHTML = html;
                drop.style.left = (r.left + window.scrollX) + 'px';
                drop.style.top = (r.bottom + window.scrollY) + 'px';
                drop.style.display = '';
            });
        }
        function SelectBillCounter(desc, billCounterCode, outletCode, ctrlId) {
            document.getElementById(ctrlId).value = desc;
            document.getElementById('hdnBillCtrCode').value = billCounterCode;
            document.getElementById('hdnOutletCode').value = outletCode;
            document.getElementById('divDrop').style.display = 'none';
            document.getElementById('btnFillDataCaller').click();
        }
        // The row's hidden account code follows its account box.
        function SelectAccount(desc, accountCode, ctrlId) {
            var box = document.getElementById(ctrlId);
            box.value = desc;
            box.nextElementSibling.value = accountCode;
            document.getElementById('divDrop').style.display = 'none';
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" EnablePageMethods="true" />
        <div id="divDrop" class="drop" style="display: none"></div>
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <asp:UpdateProgress ID="divLoadMessage" runat="server" AssociatedUpdatePanelID="UpdatePanel1">
                    <ProgressTemplate>Loading...</ProgressTemplate>
                </asp:UpdateProgress>
                <h3>Procedure Category Marking</h3>
                Bill Counter
                <input type="text" id="txtSel" runat="server" autocomplete="off" size="40" onkeyup="Find(this, 'Counter')" onfocus="this.select()" />
                <input type="hidden" id="hdnBillCtrCode" runat="server" />
                <input type="hidden" id="hdnOutletCode" runat="server" />
                <input type="hidden" id="hdnAttrId" runat="server" />
                <input type="button" id="btnFillDataCaller" runat="server" style="display: none" />
                <div id="divCounts">
                    <p>
                        Pending <input type="button" id="btnMarkPending" runat="server" />
                        Marked <input type="button" id="btnMarked" runat="server" />
                        Total <input type="button" id="btnTotal" runat="server" />
                    </p>
                    <input type="text" id="txtSearch" runat="server" placeholder="Procedure category" />
                    <input type="button" id="btnView" runat="server" value="View" />
                    <input type="button" id="btnClear" runat="server" value="Clear" />
                </div>
                <div id="divList">
                    <asp:GridView ID="grdMarking" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" DataKeyNames="pc_code">
                        <Columns>
                            <asp:TemplateField HeaderText="Code"><ItemTemplate><%# TrimString(Eval("pc_code"), 10) %></ItemTemplate></asp:TemplateField>
                            <asp:TemplateField HeaderText="Procedure Category"><ItemTemplate><%# TrimString(Eval("pc_desc"), 50) %></ItemTemplate></asp:TemplateField>
                            <asp:TemplateField HeaderText="Account Code"><ItemTemplate><%# TrimString(Eval("nacc_code"), 10) %></ItemTemplate></asp:TemplateField>
                            <asp:TemplateField HeaderText="Account">
                                <ItemTemplate><input type="text" id="txtAccount" runat="server" autocomplete="off" size="30" value='<%# TrimString(Eval("cacc_desc"), 50) %>' onkeyup="Find(this, 'Account')" /><input type="hidden" id="hdnAccountCode" runat="server" /></ItemTemplate>
                            </asp:TemplateField>
                            <asp:TemplateField HeaderText="Marked On"><ItemTemplate><%# DateNULLcheck(Eval("marked_date")) %></ItemTemplate></asp:TemplateField>
                        </Columns>
                    </asp:GridView>
                    <input type="button" id="btSave" runat="server" value="Save" />
                </div>
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
