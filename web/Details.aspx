<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="Details" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">代练订单详情</div>
<asp:Panel ID="panUnLogin" runat="server">
  <table>
    <tr><td>订单号：</td><td><asp:Label ID="labBusinessID" runat="server" /></td></tr>
    <tr><td>状态：</td><td><asp:Label ID="labState" runat="server" /></td></tr>
    <tr><td>剩余时间：</td><td><asp:Label ID="labTime" runat="server" /></td></tr>
    <tr><td>游戏：</td><td><asp:Label ID="labGameName" runat="server" /></td></tr>
    <tr><td>游戏信息：</td><td><asp:Label ID="labGameMessage" runat="server" /></td></tr>
    <tr><td>代练工作室：</td><td><asp:Label ID="labPracticeName" runat="server" /></td></tr>
    <tr><td>代练任务：</td><td><asp:Label ID="labGameTask" runat="server" /></td></tr>
    <tr><td>点卡：</td><td><asp:Label ID="labCard" runat="server" /></td></tr>
    <tr><td>协议：</td><td><asp:Label ID="labAgreemet" runat="server" /></td></tr>
    <tr><td>下单时间：</td><td><asp:Label ID="labCreateTime" runat="server" /></td></tr>
    <tr><td>审核人：</td><td><asp:Label ID="labUserName" runat="server" /></td></tr>
  </table>
</asp:Panel>
<asp:Panel ID="panLogin" runat="server">
  <table>
    <tr><td>订单号：</td><td><asp:Label ID="labBusinessID1" runat="server" /></td></tr>
    <tr><td>状态：</td><td><asp:Label ID="labState1" runat="server" /></td></tr>
    <tr><td>剩余时间：</td><td><asp:Label ID="labTime1" runat="server" /></td></tr>
    <tr><td>游戏：</td><td><asp:Label ID="labGameName1" runat="server" /></td></tr>
    <tr><td>游戏帐号：</td><td><asp:Label ID="labBGameID" runat="server" /></td></tr>
    <tr><td>游戏信息：</td><td><asp:Label ID="labGameMessage1" runat="server" /></td></tr>
    <tr><td>代练工作室：</td><td><asp:Label ID="labPracticeName1" runat="server" /></td></tr>
    <tr><td>代练任务：</td><td><asp:Label ID="labGameTask1" runat="server" /></td></tr>
    <tr><td>QQ：</td><td><asp:Label ID="labQQ" runat="server" /></td></tr>
    <tr><td>手机：</td><td><asp:Label ID="labMobile" runat="server" /></td></tr>
    <tr><td>点卡：</td><td><asp:Label ID="labCard1" runat="server" /></td></tr>
    <tr><td>协议：</td><td><asp:Label ID="labAgreemet1" runat="server" /></td></tr>
    <tr><td>下单时间：</td><td><asp:Label ID="labCreateTime1" runat="server" /></td></tr>
    <tr><td>审核人：</td><td><asp:Label ID="labUserName1" runat="server" /></td></tr>
  </table>
</asp:Panel>
<div><a href="GameSearch.aspx">返回代练进度查询</a></div>
</asp:Content>
