<%@ Control Language="C#" AutoEventWireup="false" Inherits="Welnovel.DNN.Modules.DMX.CatShortlist.Settings" %>
<%@ Register TagPrefix="dnn" TagName="Label" Src="~/controls/LabelControl.ascx" %>
<div><dnn:Label id="plPageSize" runat="server" Text="Page size" /><asp:TextBox id="txtPageSize" runat="server" />
  <asp:RequiredFieldValidator id="Requiredfieldvalidator1" runat="server" ControlToValidate="txtPageSize" ErrorMessage="A page size is required" />
  <asp:CompareValidator id="Comparevalidator1" runat="server" ControlToValidate="txtPageSize" Operator="DataTypeCheck" Type="Integer" ErrorMessage="The page size must be a whole number" /></div>
<div><dnn:Label id="plSort" runat="server" Text="Sort" /><asp:TextBox id="txtSort" runat="server" /></div>
<div><dnn:Label id="plShowRemarks" runat="server" Text="Show remarks" /><asp:CheckBox id="chkShowRemarks" runat="server" /></div>
<div><dnn:Label id="plControlToLoad" runat="server" Text="Template" /><asp:DropDownList id="ddControlToLoad" runat="server" DataTextField="Name" DataValueField="Name" /></div>
<div><dnn:Label id="plServeBootstrap" runat="server" Text="Serve Bootstrap" /><asp:CheckBox id="chkServeBootstrap" runat="server" /></div>
