<%@ Page Language="C#" AutoEventWireup="false" Inherits="ShowReportCrystal" %>
<%-- Stand-in for the Crystal Reports viewer (a report renderer that cannot be had here): lists the report's rows. --%>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Report</title>
    <style type="text/css">body { font-family: Tahoma, Arial, sans-serif; font-size: 13px; }</style>
</head>
<body>
<form id="form1" runat="server">
    <h2><asp:Label ID="LblReportName" runat="server" /></h2>
    <p><asp:Label ID="LblDates" runat="server" /></p>
    <p><asp:Label ID="LblMember" runat="server" /></p>
    <asp:GridView ID="GrReport" runat="server" CellPadding="3" EmptyDataText="Nothing to print." />
</form>
</body>
</html>
