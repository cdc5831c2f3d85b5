<%@ Page Language="vb" AutoEventWireup="false" Inherits="Members_Member_HistoryOfChangeCode" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>History of Activate/ Renew Member</title>
    <script type="text/javascript">
        function SelectAllShop(chkAll) {
            var shops = document.getElementById('chklShopInfo').getElementsByTagName('input');
            for (var i = 0; i < shops.length; i++) shops[i].checked = chkAll.checked;
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <div id="showPage" runat="server">
            <h3><asp:Label ID="lblHeader" runat="server" /></h3>
            <table id="tbCondition" runat="server" border="0" cellpadding="3">
                <tr>
                    <td id="tdShopInfo" runat="server">
                        <table><tr>
                            <td id="ShowShopInfoList" runat="server">
                                <asp:CheckBox ID="chkSelectAllShop" runat="server" Text="Select all shops" onclick="SelectAllShop(document.getElementById('chkSelectAllShop'))" />
                                <asp:Panel ID="pnlShop" runat="server"><asp:CheckBoxList ID="chklShopInfo" runat="server" /></asp:Panel>
                            </td>
                            <td id="ShowShopInfoCombo" runat="server"><asp:DropDownList ID="cboShopInfo" runat="server" /></td>
                        </tr></table>
                    </td>
                    <td id="tdMasterShop" runat="server">
                        <div id="ShowMasterShop" runat="server">
                            <asp:Panel ID="pnlMasterShop" runat="server"><asp:CheckBoxList ID="chklMasterShop" runat="server" AutoPostBack="true" /></asp:Panel>
                        </div>
                    </td>
                </tr>
                <tr>
                    <td colspan="2">
                        <asp:RadioButton ID="optMonthly" runat="server" GroupName="ReportDate" Text="Monthly" />
                        <asp:DropDownList ID="cboMonthlyMonth" runat="server" /> <asp:DropDownList ID="cboMonthlyYear" runat="server" /><br />
                        <asp:RadioButton ID="optYearLy" runat="server" GroupName="ReportDate" Text="Yearly" />
                        <asp:DropDownList ID="cboYearlyYear" runat="server" /><br />
                        <asp:RadioButton ID="optDateRange" runat="server" GroupName="ReportDate" Text="From" />
                        <asp:DropDownList ID="cboRangeStartDay" runat="server" /> <asp:DropDownList ID="cboRangeStartMonth" runat="server" /> <asp:DropDownList ID="cboRangeStartYear" runat="server" />
                        to
                        <asp:DropDownList ID="cboRangeEndDay" runat="server" /> <asp:DropDownList ID="cboRangeEndMonth" runat="server" /> <asp:DropDownList ID="cboRangeEndYear" runat="server" />
                    </td>
                </tr>
                <tr>
                    <td id="tdHistoryType" runat="server">
                        <asp:Panel ID="pnlHistoryType" runat="server"><asp:CheckBoxList ID="chklHistoryType" runat="server" /></asp:Panel>
                    </td>
                    <td id="tdMemberGroup" runat="server">
                        <asp:Label ID="lblMemberGroup" runat="server" /> <asp:DropDownList ID="cboMemberGroup" runat="server" /><br />
                        <asp:Label ID="lblSearchMemberCode" runat="server" /> <asp:TextBox ID="txtSearchMemberCode" runat="server" />
                    </td>
                </tr>
                <tr>
                    <td colspan="2">
                        <asp:DropDownList ID="cboOrderingType" runat="server" />
                        <asp:Button ID="cmdDisplayReport" runat="server" />
                    </td>
                </tr>
            </table>
            <div id="dvPrint" runat="server"><asp:LinkButton ID="cmdExportData" runat="server" /></div>
            <div id="HeaderResult" runat="server"></div>
            <div id="CreateReportDate" runat="server"></div>
            <div id="ResultData" runat="server"></div>
        </div>
        <div id="errorMsg" runat="server"></div>
    </form>
</body>
</html>
