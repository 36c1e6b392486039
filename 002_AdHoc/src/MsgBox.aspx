<%@ Page Language="C#" AutoEventWireup="false" Inherits="AdHoc.MsgBox" %>
<html>
<head><title>Message</title></head>
<body>
<form id="frmMsg" runat="server">
<asp:Label id="lblMsg1" runat="server" /><br />
<asp:TextBox id="txtMsg1" runat="server" TextMode="MultiLine" /><br />
<asp:Button id="cmdMsg1" runat="server" Text="Close" />
</form>
</body>
</html>
