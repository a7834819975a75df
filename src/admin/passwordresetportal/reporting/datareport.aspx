<%@ Page AutoEventWireup="false" Inherits="admin_passwordresetportal_reporting_datareport" %>
<%@ Register Assembly="Telerik.Web.UI" Namespace="Telerik.Web.UI" TagPrefix="telerik" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Password Reset Portal Reports</title>
    <asp:Literal ID="litHead" runat="server" />
</head>
<body>
    <form id="form1" runat="server">
        <telerik:RadScriptManager ID="RadScriptManager1" runat="server" />
        <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" />
        <telerik:RadAjaxPanel ID="MainPanel" runat="server">
            <asp:Image ID="Image1" runat="server" ImageUrl="~/blank.png" AlternateText="" />
            <h1><asp:Label ID="ReportName" runat="server" /></h1>
            <p><asp:Label ID="ReportDescription" runat="server" /></p>
            <telerik:RadGrid ID="RadGrid1" runat="server" AllowFilteringByColumn="True" OnColumnCreated="RadGrid1_ColumnCreated" />
            <asp:LinkButton ID="ReturnButton" runat="server" Text="Return" />
            <asp:LinkButton ID="ExportButton" runat="server" Text="Export to Excel (Xlsx)" />
            <asp:LinkButton ID="ExportButton2" runat="server" Text="Export to Excel (ExcelML)" />
        </telerik:RadAjaxPanel>
    </form>
</body>
</html>
