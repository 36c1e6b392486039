<%@ Page AutoEventWireup="false" Inherits="AdHocSharp.Word, AdHocChartSharp" %>
<html>
<head><title>Word</title></head>
<body>
<p>No chart was inserted.</p>
<p><a href="InsertChart.aspx">Back to the chart</a> | <a href="Default.aspx">Back to the query</a></p>
</body>
</html>
