<%@ Page Language="C#" AutoEventWireup="false" Inherits="Reports_Frm_Report_Transfer_Receipt" %>
<%@ Register Assembly="AjaxControlToolkit" Namespace="AjaxControlToolkit" TagPrefix="cc1" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Transfer / Receipt Report</title>
    <style type="text/css">
        body { font-family: Tahoma, Arial, sans-serif; font-size: 13px; }
        .filters td { padding: 3px 6px; }
        select.aspNetDisabled { pointer-events: none; color: #888; background: #eee; }
        .popup { position: fixed; top: 60px; left: 50%; margin-left: -330px; width: 640px; padding: 10px; background: #fff; border: 2px solid #336; box-shadow: 0 0 0 2000px rgba(0,0,0,0.3); z-index: 100; }
    </style>
    <script type="text/javascript">
        var SelectedRow = null;
        function SelectRow(row, index) {
            if (SelectedRow != null) { SelectedRow.style.backgroundColor = SelectedRow.OldColor; }
            row.OldColor = row.style.backgroundColor;
            row.style.backgroundColor = '#FFE0C0';
            SelectedRow = row;
        }
    </script>
</head>
<body>
<form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <h2><asp:Label ID="lblHeader" runat="server" /></h2>
    <asp:UpdatePanel ID="UpdatePanelProductlevel" runat="server"><ContentTemplate>
        <asp:Panel ID="PanelProductLevel" runat="server"><table class="filters">
            <tr><td><asp:Label ID="lblReports" runat="server" /></td><td><asp:DropDownList ID="DdlSelectReport" runat="server" AutoPostBack="true" /></td>
                <td><asp:Label ID="LblSelectReportType" runat="server" /></td><td><asp:DropDownList ID="DdlReportType" runat="server" AutoPostBack="true" /></td></tr>
            <tr><td><asp:Label ID="lblstatus" runat="server" /></td><td><asp:DropDownList ID="DdlStatus" runat="server" /></td>
                <td><asp:Label ID="lbllocation" runat="server" /></td><td><asp:DropDownList ID="DDlProLevel" runat="server" AutoPostBack="true" /></td></tr>
            <tr><td></td><td></td><td><asp:Label ID="LblToProLevel" runat="server" Visible="false" /></td><td><asp:DropDownList ID="DDlToProLevel" runat="server" Visible="false" /></td></tr>
        </table></asp:Panel>
    </ContentTemplate></asp:UpdatePanel>
    <asp:UpdatePanel ID="UpdatePanelProduct" runat="server"><ContentTemplate>
        <asp:Panel ID="PnlProduct" runat="server"><table class="filters">
            <tr><td><asp:Label ID="lblGroupMeterial" runat="server" /></td><td><asp:DropDownList ID="DDlGrpMaterial" runat="server" AutoPostBack="true" OnSelectedIndexChanged="DDlGrpMaterial_SelectedIndexChanged" /></td>
                <td><asp:Button ID="BtnShowSum" runat="server" /></td></tr>
            <tr><td><asp:Label ID="lblDeptMaterial" runat="server" /></td><td><asp:DropDownList ID="DDLDeptMaterial" runat="server" AutoPostBack="true" OnSelectedIndexChanged="DDLDeptMaterial_SelectedIndexChanged" /></td>
                <td><asp:Button ID="BtnShowData" runat="server" /></td></tr>
            <tr><td><asp:Label ID="lblMaterials" runat="server" /></td><td><asp:DropDownList ID="DDlMaterial" runat="server" /></td>
                <td><asp:Button ID="BtnReport" runat="server" Enabled="false" /></td></tr>
        </table></asp:Panel>
    </ContentTemplate></asp:UpdatePanel>
    <asp:UpdatePanel ID="UpdatePanelDate" runat="server"><ContentTemplate>
        <asp:Panel ID="PanelDate" runat="server"><table class="filters"><tr>
            <td><asp:Label ID="lblStartDate" runat="server" /></td>
            <td><asp:TextBox ID="TxtStartDate" runat="server" /> <asp:ImageButton ID="ImgBtnStart" runat="server" ImageUrl="calendar.svg" AlternateText="Calendar" />
                <cc1:CalendarExtender ID="CalendarStart" runat="server" TargetControlID="TxtStartDate" PopupButtonID="ImgBtnStart" Format="d/M/yyyy" /></td>
            <td><asp:Label ID="lblEndDate" runat="server" /></td>
            <td><asp:TextBox ID="TxtEndDate" runat="server" /> <asp:ImageButton ID="ImgBtnEnd" runat="server" ImageUrl="calendar.svg" AlternateText="Calendar" />
                <cc1:CalendarExtender ID="CalendarEnd" runat="server" TargetControlID="TxtEndDate" PopupButtonID="ImgBtnEnd" Format="d/M/yyyy" /></td>
        </tr></table></asp:Panel>
    </ContentTemplate></asp:UpdatePanel>
    <asp:UpdatePanel ID="UpdateVendorGr" runat="server"><ContentTemplate>
        <table class="filters"><tr>
            <td><asp:Label ID="lblVendorGroup1" runat="server" /></td><td><asp:DropDownList ID="DDlVendorGroup" runat="server" AutoPostBack="true" /></td>
            <td><asp:Label ID="lblVendor1" runat="server" /></td><td><asp:DropDownList ID="DdlVendor" runat="server" /></td>
            <td><asp:Button ID="BtnShowVendor" runat="server" /></td>
        </tr></table>
    </ContentTemplate></asp:UpdatePanel>
    <asp:UpdateProgress ID="UpdateProgress1" runat="server"><ProgressTemplate>Loading...</ProgressTemplate></asp:UpdateProgress>
    <asp:Panel ID="PanelHide" runat="server" Style="display: none">
        <asp:Panel ID="Panel1" runat="server">
            <asp:Label ID="LblSession" runat="server" /><asp:Label ID="LblId" runat="server" /><asp:Label ID="LblSelectReport" runat="server" />
            <asp:Label ID="LblGroupID" runat="server" /><asp:Label ID="LblSelectBtnShowAllORShowSum" runat="server" Text="False" /><asp:Label ID="LBlSelectHeader" runat="server" />
        </asp:Panel>
    </asp:Panel>
    <cc1:ModalPopupExtender ID="ModalPopupExtender1" runat="server" TargetControlID="BtnShowVendor" PopupControlID="Pnl2" CancelControlID="BtnCancelVendor" />
    <asp:Panel ID="Pnl2" runat="server" CssClass="popup">
        <asp:UpdatePanel ID="UPdateSelectSearch" runat="server"><ContentTemplate>
            <table class="filters">
                <tr><td><asp:Label ID="lblSearchType" runat="server" /></td><td><asp:RadioButtonList ID="RdoSelect" runat="server" RepeatDirection="Horizontal">
                    <asp:ListItem Value="0" Selected="True" /><asp:ListItem Value="1" /></asp:RadioButtonList></td></tr>
                <tr><td><asp:Label ID="LblSelectVendorGroup" runat="server" /></td><td><asp:DropDownList ID="DdlvendorGroup1" runat="server" /></td></tr>
                <tr><td><asp:Label ID="LblSelectVendor" runat="server" /></td><td><asp:TextBox ID="TxtSearch" runat="server" /> <asp:Button ID="BtnSearch" runat="server" /></td></tr>
            </table>
        </ContentTemplate></asp:UpdatePanel>
        <asp:UpdatePanel ID="UpdateSearchBy" runat="server"><ContentTemplate>
            <asp:DropDownList ID="DdlSearchBy" runat="server"><asp:ListItem Value="0" /><asp:ListItem Value="1" /><asp:ListItem Value="2" /></asp:DropDownList>
            <asp:DropDownList ID="DdlOrderBy" runat="server"><asp:ListItem Value="0" /><asp:ListItem Value="1" /></asp:DropDownList>
        </ContentTemplate></asp:UpdatePanel>
        <asp:UpdateProgress ID="UpdateProgressVendor" runat="server"><ProgressTemplate>Searching...</ProgressTemplate></asp:UpdateProgress>
        <asp:UpdatePanel ID="UpdatePanelSelectVendor" runat="server"><ContentTemplate>
            <asp:Panel ID="PnlSelectVendor" runat="server">
                <asp:Label ID="LblReport" runat="server" />
                <asp:GridView ID="GrviewVendor" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="5" Width="100%">
                    <Columns>
                        <asp:BoundField DataField="VendorID" Visible="false" />
                        <asp:BoundField DataField="VendorCode" />
                        <asp:BoundField DataField="VendorName" />
                        <asp:BoundField DataField="VendorGroupID" Visible="false" />
                        <asp:BoundField DataField="VendorGroupName" />
                    </Columns>
                </asp:GridView>
            </asp:Panel>
            <table class="filters"><tr>
                <td><asp:Label ID="LblVendorGroupSelect" runat="server" /></td><td><asp:TextBox ID="TxtVendorId" runat="server" /></td>
                <td><asp:Label ID="LblVendorSelect" runat="server" /></td><td><asp:TextBox ID="TxtVendorName" runat="server" /></td>
            </tr></table>
            <asp:Label ID="Label6" runat="server" ForeColor="Red" />
            <asp:Button ID="BtnSelectVendor" runat="server" /> <asp:Button ID="BtnCancelVendor" runat="server" />
        </ContentTemplate></asp:UpdatePanel>
    </asp:Panel>
    <asp:UpdatePanel ID="UpdateGr" runat="server"><ContentTemplate>
        <asp:GridView ID="GrView" runat="server" AllowPaging="true" CellPadding="3" />
    </ContentTemplate></asp:UpdatePanel>
</form>
</body>
</html>
