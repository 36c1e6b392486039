<%@ Application Language="C#" Inherits="AdHoc.Global" %>
