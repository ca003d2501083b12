<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="PayMoney" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">充值汇款说明</div>
<asp:GridView ID="grvMoney" runat="server" AutoGenerateColumns="false" Width="100%">
  <Columns>
    <asp:BoundField DataField="PayMentName" HeaderText="汇款方式" />
    <asp:BoundField DataField="PayMentDetail" HeaderText="帐户信息" HtmlEncode="false" />
  </Columns>
</asp:GridView>
</asp:Content>
