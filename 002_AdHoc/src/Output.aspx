<%@ Page Language="C#" AutoEventWireup="false" Inherits="AdHoc.Output" %>
<html>
<head><title>Output</title></head>
<body>
<form id="Form1" runat="server">
<asp:Panel id="pnlHolder" runat="server">
<asp:DataGrid id="dgMain" runat="server" />
</asp:Panel>
</form>
</body>
</html>
