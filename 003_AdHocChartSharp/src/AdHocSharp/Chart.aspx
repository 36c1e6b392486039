<%@ Page AutoEventWireup="false" Inherits="Aspose.Chart.Demos.GalleryInApi, AdHocChartSharp" %>
<html>
<head><title>Chart</title></head>
<body>
<form id="Form1" runat="server">
<asp:Image id="Image1" runat="server" Width="500" Height="300" /><br />
<asp:Button id="Button1" runat="server" Text="Insert Chart" />
<asp:Button id="Button2" runat="server" Text="Insert Chart Picture" />
<table>
<tr><td><asp:Label id="Label1" runat="server" Text="Chart type" /></td><td><asp:DropDownList id="DropDownList1" runat="server" AutoPostBack="true"><asp:ListItem>Bar</asp:ListItem><asp:ListItem>Line</asp:ListItem><asp:ListItem>Pie</asp:ListItem><asp:ListItem>StackBar</asp:ListItem><asp:ListItem>StackLine</asp:ListItem><asp:ListItem>StackArea</asp:ListItem><asp:ListItem>Area</asp:ListItem><asp:ListItem>StackArea100</asp:ListItem><asp:ListItem>Radar</asp:ListItem><asp:ListItem>Stock</asp:ListItem><asp:ListItem>VolumeStock</asp:ListItem><asp:ListItem>CandleStick</asp:ListItem><asp:ListItem>VolumeCandleStick</asp:ListItem><asp:ListItem>ScatterPlot</asp:ListItem><asp:ListItem>OHLC</asp:ListItem><asp:ListItem>StackPyramid</asp:ListItem><asp:ListItem>Pyramid</asp:ListItem><asp:ListItem>Doughnut</asp:ListItem><asp:ListItem>StackDoughnut</asp:ListItem><asp:ListItem>Funnel</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label67" runat="server" Text="Column" /></td><td><asp:DropDownList id="ddl1Field" runat="server" AutoPostBack="true"></asp:DropDownList></td></tr>
<tr><td><asp:Label id="LabelSeriesCount" runat="server" Text="Series count" /></td><td><asp:TextBox id="TextBoxSeriesCount" runat="server" AutoPostBack="true" Text="1" /></td></tr>
<tr><td><asp:Label id="Label3" runat="server" Text="Point count" /></td><td><asp:TextBox id="TextBoxPointCount" runat="server" AutoPostBack="true" Text="10" /></td></tr>
<tr><td><asp:Label id="Label4" runat="server" Text="Minimum Y" /></td><td><asp:TextBox id="TextBoxMinY" runat="server" AutoPostBack="true" Text="0" /></td></tr>
<tr><td><asp:Label id="Label5" runat="server" Text="Maximum Y" /></td><td><asp:TextBox id="TextBoxMaxY" runat="server" AutoPostBack="true" Text="100" /></td></tr>
<tr><td><asp:Label id="Label3D" runat="server" Text="3D" /></td><td><asp:CheckBox id="CheckBox3D" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label43" runat="server" Text="Angle X" /></td><td><asp:TextBox id="Textbox19" runat="server" AutoPostBack="true" Text="30" /></td></tr>
<tr><td><asp:Label id="Label62" runat="server" Text="Angle Y" /></td><td><asp:TextBox id="Textbox20" runat="server" AutoPostBack="true" Text="30" /></td></tr>
<tr><td><asp:Label id="Label63" runat="server" Text="Cluster" /></td><td><asp:CheckBox id="CheckBox21" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label64" runat="server" Text="Perspective" /></td><td><asp:TextBox id="Textbox21" runat="server" AutoPostBack="true" Text="10" /></td></tr>
<tr><td><asp:Label id="Label65" runat="server" Text="3D frame width" /></td><td><asp:TextBox id="Textbox22" runat="server" AutoPostBack="true" Text="5" /></td></tr>
<tr><td><asp:Label id="Label66" runat="server" Text="Light style" /></td><td><asp:DropDownList id="Dropdownlist11" runat="server" AutoPostBack="true"><asp:ListItem>None</asp:ListItem><asp:ListItem>Simplistic</asp:ListItem><asp:ListItem>Realistic</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label33" runat="server" Text="Border" /></td><td><asp:DropDownList id="Dropdownlist9" runat="server" AutoPostBack="true"><asp:ListItem>Full</asp:ListItem><asp:ListItem>None</asp:ListItem><asp:ListItem>TopBottomLeftRight</asp:ListItem><asp:ListItem>TopRight</asp:ListItem><asp:ListItem>TopLeft</asp:ListItem><asp:ListItem>BottomLeft</asp:ListItem><asp:ListItem>BottomRight</asp:ListItem><asp:ListItem>BottomLeftTop</asp:ListItem><asp:ListItem>TopBottomRight</asp:ListItem><asp:ListItem>LeftTopRight</asp:ListItem><asp:ListItem>Top</asp:ListItem><asp:ListItem>Bottom</asp:ListItem><asp:ListItem>Left</asp:ListItem><asp:ListItem>Right</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label53" runat="server" Text="Border width" /></td><td><asp:TextBox id="TextBox17" runat="server" AutoPostBack="true" Text="1" /></td></tr>
<tr><td><asp:Label id="Label40" runat="server" Text="Gradient" /></td><td><asp:DropDownList id="Dropdownlist5" runat="server" AutoPostBack="true"><asp:ListItem>None</asp:ListItem><asp:ListItem>Horizontal</asp:ListItem><asp:ListItem>Vertical</asp:ListItem><asp:ListItem>DiagonalLeft</asp:ListItem><asp:ListItem>DiagonalRight</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label45" runat="server" Text="Smoothing" /></td><td><asp:DropDownList id="DropDownList12" runat="server" AutoPostBack="true"><asp:ListItem>Default</asp:ListItem><asp:ListItem>HighSpeed</asp:ListItem><asp:ListItem>HighQuality</asp:ListItem><asp:ListItem>None</asp:ListItem><asp:ListItem>AntiAlias</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label54" runat="server" Text="Colours" /></td><td><asp:DropDownList id="DropDownList10" runat="server" AutoPostBack="true"><asp:ListItem>BySeries</asp:ListItem><asp:ListItem>Single</asp:ListItem><asp:ListItem>ByPoint</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label48" runat="server" Text="Automatic Y range" /></td><td><asp:CheckBox id="CheckBox20" runat="server" AutoPostBack="true" Checked="true" /></td></tr>
<tr><td><asp:Label id="Label49" runat="server" Text="Y axis minimum" /></td><td><asp:TextBox id="TextBox13" runat="server" AutoPostBack="true" Text="0" /></td></tr>
<tr><td><asp:Label id="Label50" runat="server" Text="Y axis maximum" /></td><td><asp:TextBox id="TextBox14" runat="server" AutoPostBack="true" Text="1000" /></td></tr>
<tr><td><asp:Label id="Label42" runat="server" Text="Y axis interval" /></td><td><asp:TextBox id="TextBox12" runat="server" AutoPostBack="true" Text="100" /></td></tr>
<tr><td><asp:Label id="Label44" runat="server" Text="Y label colour" /></td><td><asp:DropDownList id="DropDownList14" runat="server" AutoPostBack="true"><asp:ListItem>Black</asp:ListItem><asp:ListItem>Blue</asp:ListItem><asp:ListItem>Red</asp:ListItem><asp:ListItem>Green</asp:ListItem><asp:ListItem>Gray</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label51" runat="server" Text="Y label angle" /></td><td><asp:TextBox id="TextBox15" runat="server" AutoPostBack="true" Text="0" /></td></tr>
<tr><td><asp:Label id="Label52" runat="server" Text="Y label format" /></td><td><asp:DropDownList id="Dropdownlist23" runat="server" AutoPostBack="true"><asp:ListItem>G</asp:ListItem><asp:ListItem>N0</asp:ListItem><asp:ListItem>N2</asp:ListItem><asp:ListItem>F1</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label46" runat="server" Text="Legend" /></td><td><asp:CheckBox id="CheckBox8" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label57" runat="server" Text="Legend position" /></td><td><asp:DropDownList id="DropDownList13" runat="server" AutoPostBack="true"><asp:ListItem>Right</asp:ListItem><asp:ListItem>Left</asp:ListItem><asp:ListItem>Top</asp:ListItem><asp:ListItem>Bottom</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label41" runat="server" Text="Labels" /></td><td><asp:CheckBox id="Checkbox25" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label55" runat="server" Text="Label value" /></td><td><asp:DropDownList id="DropDownList15" runat="server" AutoPostBack="true"><asp:ListItem>YValue</asp:ListItem><asp:ListItem>XValue</asp:ListItem><asp:ListItem>Percent</asp:ListItem><asp:ListItem>SeriesName</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label56" runat="server" Text="Label format" /></td><td><asp:DropDownList id="DropDownList16" runat="server" AutoPostBack="true"><asp:ListItem>G</asp:ListItem><asp:ListItem>N0</asp:ListItem><asp:ListItem>N2</asp:ListItem><asp:ListItem>F1</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label24" runat="server" Text="Stacked bars" /></td><td><asp:CheckBox id="CheckBox1" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label19" runat="server" Text="Clustered bars" /></td><td><asp:CheckBox id="CheckBox16" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label12" runat="server" Text="Bar option" /></td><td><asp:CheckBox id="CheckBox2" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label25" runat="server" Text="Hide X grid" /></td><td><asp:CheckBox id="CheckBox3" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label13" runat="server" Text="Hide Y grid" /></td><td><asp:CheckBox id="CheckBox4" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label6" runat="server" Text="Cross zero" /></td><td><asp:CheckBox id="CheckBox18" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label7" runat="server" Text="Line width" /></td><td><asp:TextBox id="TextBox1" runat="server" AutoPostBack="true" Text="2" /></td></tr>
<tr><td><asp:Label id="Label26" runat="server" Text="Markers" /></td><td><asp:CheckBox id="CheckBox5" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label27" runat="server" Text="Shadow" /></td><td><asp:CheckBox id="CheckBox7" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label16" runat="server" Text="Step line" /></td><td><asp:CheckBox id="CheckBox10" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label31" runat="server" Text="Series option" /></td><td><asp:CheckBox id="CheckBox15" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label32" runat="server" Text="Series option 2" /></td><td><asp:CheckBox id="CheckBox17" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label20" runat="server" Text="Pie start angle" /></td><td><asp:TextBox id="TextBox2" runat="server" AutoPostBack="true" Text="0" /></td></tr>
<tr><td><asp:Label id="Label8" runat="server" Text="Pie explode" /></td><td><asp:TextBox id="TextBox3" runat="server" AutoPostBack="true" Text="0" /></td></tr>
<tr><td><asp:Label id="Label21" runat="server" Text="Stack style" /></td><td><asp:DropDownList id="DropDownList2" runat="server" AutoPostBack="true"><asp:ListItem>Normal</asp:ListItem><asp:ListItem>Smooth</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label9" runat="server" Text="Area style" /></td><td><asp:DropDownList id="DropDownList3" runat="server" AutoPostBack="true"><asp:ListItem>Normal</asp:ListItem><asp:ListItem>Smooth</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label11" runat="server" Text="Stack order" /></td><td><asp:DropDownList id="DropDownList4" runat="server" AutoPostBack="true"><asp:ListItem>Normal</asp:ListItem><asp:ListItem>Reverse</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label34" runat="server" Text="Stack option" /></td><td><asp:DropDownList id="DropDownList6" runat="server" AutoPostBack="true"><asp:ListItem>Normal</asp:ListItem><asp:ListItem>Reverse</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label35" runat="server" Text="Stack option 2" /></td><td><asp:DropDownList id="DropDownList7" runat="server" AutoPostBack="true"><asp:ListItem>Normal</asp:ListItem><asp:ListItem>Reverse</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label14" runat="server" Text="Area option" /></td><td><asp:CheckBox id="CheckBox6" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label39" runat="server" Text="Point width" /></td><td><asp:TextBox id="TextBox9" runat="server" AutoPostBack="true" Text="0.8" /></td></tr>
<tr><td><asp:Label id="Label38" runat="server" Text="Point style" /></td><td><asp:DropDownList id="DropDownList8" runat="server" AutoPostBack="true"><asp:ListItem>Normal</asp:ListItem><asp:ListItem>Cylinder</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label22" runat="server" Text="Stock width" /></td><td><asp:TextBox id="TextBox4" runat="server" AutoPostBack="true" Text="1" /></td></tr>
<tr><td><asp:Label id="Label10" runat="server" Text="Candle width" /></td><td><asp:TextBox id="TextBox5" runat="server" AutoPostBack="true" Text="1" /></td></tr>
<tr><td><asp:Label id="Label23" runat="server" Text="Up colour" /></td><td><asp:TextBox id="TextBox6" runat="server" AutoPostBack="true" Text="Green" /></td></tr>
<tr><td><asp:Label id="Label36" runat="server" Text="Down colour" /></td><td><asp:TextBox id="TextBox7" runat="server" AutoPostBack="true" Text="Red" /></td></tr>
<tr><td><asp:Label id="Label37" runat="server" Text="Volume colour" /></td><td><asp:TextBox id="TextBox8" runat="server" AutoPostBack="true" Text="Gray" /></td></tr>
<tr><td><asp:Label id="Label15" runat="server" Text="Candle line" /></td><td><asp:TextBox id="TextBox11" runat="server" AutoPostBack="true" Text="1" /></td></tr>
<tr><td><asp:Label id="Label28" runat="server" Text="Candle option" /></td><td><asp:CheckBox id="CheckBox9" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label17" runat="server" Text="Candle labels" /></td><td><asp:CheckBox id="CheckBox12" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label29" runat="server" Text="OHLC option" /></td><td><asp:CheckBox id="CheckBox11" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label2" runat="server" Text="Marker size" /></td><td><asp:TextBox id="TextBox10" runat="server" AutoPostBack="true" Text="5" /></td></tr>
<tr><td><asp:Label id="Label30" runat="server" Text="Doughnut option" /></td><td><asp:CheckBox id="CheckBox13" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label18" runat="server" Text="Stack doughnut option" /></td><td><asp:CheckBox id="CheckBox14" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label58" runat="server" Text="" /></td><td><asp:TextBox id="TextBox16" runat="server" AutoPostBack="true" Text="0" /></td></tr>
<tr><td><asp:Label id="Label59" runat="server" Text="" /></td><td><asp:CheckBox id="CheckBox19" runat="server" AutoPostBack="true" /></td></tr>
<tr><td><asp:Label id="Label60" runat="server" Text="" /></td><td><asp:TextBox id="TextBox18" runat="server" AutoPostBack="true" Text="0" /></td></tr>
<tr><td><asp:Label id="Label61" runat="server" Text="" /></td><td><asp:DropDownList id="DropDownList17" runat="server" AutoPostBack="true"><asp:ListItem>None</asp:ListItem></asp:DropDownList></td></tr>
<tr><td><asp:Label id="Label47" runat="server" Text="" /></td><td><asp:DropDownList id="DropDownList18" runat="server" AutoPostBack="true"><asp:ListItem>None</asp:ListItem></asp:DropDownList></td></tr>
<tr><td></td><td><asp:DropDownList id="DropDownList19" runat="server" AutoPostBack="true"><asp:ListItem>None</asp:ListItem></asp:DropDownList></td></tr>
</table>
</form>
</body>
</html>
