<%@ Page Language="C#" Inherits="DotNetNuke.Framework.DefaultPage" %>
<%-- Stand-in of DotNetNuke's host page --%>
<html><body><form id="Form" runat="server"></form></body></html>
