<%@ Page AutoEventWireup="false" Inherits="AdHocSharp._Default" %>
<%@ Register TagPrefix="aspose" Namespace="Aspose.AdHoc" Assembly="Aspose.AdHoc" %>
<html>
<head><title>Ad hoc query</title></head>
<body>
<form id="Form1" runat="server">
<aspose:AdHoc id="ahMain" runat="server" />
<asp:Panel id="pnlHolder" runat="server">
<asp:Button id="cmdShow" runat="server" Text="Show SQL" />
<asp:Button id="cmdHide" runat="server" Text="Hide SQL" />
<asp:Button id="cmdOut7" runat="server" Text="Load Sample Query" /><br />
<asp:Label id="lblOut2" runat="server" Visible="false" Text="Output: " />
<asp:Button id="cmdOut1" runat="server" Visible="false" Text="Select" />
<asp:Button id="cmdOut2" runat="server" Visible="false" Text="Where" />
<asp:Button id="cmdOut3" runat="server" Visible="false" Text="Order By" />
<asp:Button id="cmdOut4" runat="server" Visible="false" Text="Row Filter" />
<asp:Button id="cmdOut5" runat="server" Visible="false" Text="Full SQL" />
<asp:Button id="cmdOut6" runat="server" Visible="false" Text="Human-Readable Where" />
<asp:Button id="cmdOut8" runat="server" Visible="false" Text="Excel" />
<asp:Button id="cmdOut9" runat="server" Visible="false" Text="Word" />
</asp:Panel>
</form>
</body>
</html>
