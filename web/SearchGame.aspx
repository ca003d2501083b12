<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="SearchGame" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">拍单详情</div>
<asp:Panel ID="PanUnlogin" runat="server">
  <div><asp:Label ID="labGameName" runat="server" /></div>
  <div>需求：<asp:Label ID="labMessageOrder" runat="server" /></div>
  <div style="color:#cc0000">登录后的代练工作室才能查看联系方式。</div>
</asp:Panel>
<asp:Panel ID="PanLogin" runat="server">
  <div><asp:Label ID="labTitle" runat="server" /></div>
  <table>
    <tr><td>游戏：</td><td><asp:Label ID="labGameName1" runat="server" /></td></tr>
    <tr><td>线路：</td><td><asp:Label ID="labOnline" runat="server" /></td></tr>
    <tr><td>电话：</td><td><asp:Label ID="labPhone" runat="server" /></td></tr>
    <tr><td>QQ：</td><td><asp:Label ID="labQQ" runat="server" /></td></tr>
    <tr><td>需求：</td><td><asp:Label ID="labOrder" runat="server" /></td></tr>
  </table>
</asp:Panel>
<div><a href="AllMySearch.aspx">返回拍单列表</a></div>
</asp:Content>
