<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="CustomCenter" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">客服中心</div>
<asp:DataList ID="dlCustom" runat="server">
  <ItemTemplate>客服 <%# Eval("RealName") %>：QQ <a href='tencent://message/?uin=<%# Eval("CustomQQ") %>'><%# Eval("CustomQQ") %></a></ItemTemplate>
</asp:DataList>
<div class="title">联系方式</div>
<table cellpadding="3">
  <tr><td>公司名称：</td><td><asp:Label ID="labCompanyName" runat="server" /></td></tr>
  <tr><td>地址：</td><td><asp:Label ID="labCompanyAddress" runat="server" /></td></tr>
  <tr><td>邮编：</td><td><asp:Label ID="labCompanyPost" runat="server" /></td></tr>
  <tr><td>电话：</td><td><asp:Label ID="labCompanyPhone" runat="server" /></td></tr>
  <tr><td>传真：</td><td><asp:Label ID="labCompanyFax" runat="server" /></td></tr>
  <tr><td>电子邮件：</td><td><asp:Label ID="labCompanyEmail" runat="server" /></td></tr>
  <tr><td>QQ：</td><td><asp:Label ID="labCompanyQQ" runat="server" /></td></tr>
</table>
</asp:Content>
