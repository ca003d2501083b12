<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="Relationship" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">联系我们</div>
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
