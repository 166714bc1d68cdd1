<%@ Control Language="C#" %>
<%-- Stand-in of DotNetNuke's label control: shows its text --%>
<script runat="server">public string Text;</script>
<label><%= Text %></label>
