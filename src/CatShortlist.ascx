<%@ Control Language="C#" AutoEventWireup="false" Inherits="Welnovel.DNN.Modules.DMX.CatShortlist.CatShortlist" %>
<asp:DataGrid id="dgFiles" runat="server" AllowPaging="true" AutoGenerateColumns="false" OnPageIndexChanged="FileGridPageCommand">
  <PagerStyle Mode="NumericPages" />
  <Columns>
    <asp:TemplateColumn HeaderText="Title">
      <ItemTemplate><%# Eval("Title") %><div class="Remarks" style="display:<%# ShowRemarks %>"><%# Eval("Remarks") %></div></ItemTemplate>
    </asp:TemplateColumn>
  </Columns>
</asp:DataGrid>
