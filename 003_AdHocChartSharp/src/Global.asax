<%@ Application Inherits="AdHocChartSharp.Global" %>
