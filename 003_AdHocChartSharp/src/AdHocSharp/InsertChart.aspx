<%@ Page AutoEventWireup="false" Inherits="AdHocSharp.InsertChart, AdHocChartSharp" %>
<html>
<head><title>Insert a chart</title></head>
<body>
<iframe id="frmChart" src="Chart.aspx" width="100%" height="95%" frameborder="0"></iframe>
</body>
</html>
