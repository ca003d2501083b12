<%@ Page Language="C#" AutoEventWireup="true" Inherits="Order" %>
<%@ Register Src="~/datex.ascx" TagName="datex" TagPrefix="uc1" %>
<!DOCTYPE html>
<html>
<head runat="server" id="mycss"><title>我要下单</title></head>
<body>
<form id="form1" runat="server">
<div id="top">
  <asp:Image ID="img" runat="server" AlternateText="logo" />
</div>
<div id="menu"><a href="Default.aspx">首页</a> | <a href="DLSearch.aspx">代练工作室搜索</a> | <a href="GameOrder.aspx">下单须知</a></div>
<table width="700" cellspacing="0" cellpadding="4" style="margin:10px auto">
  <tr><td colspan="2" class="title">我要下单 — 填写代练订单</td></tr>
  <tr><td>客服QQ：</td><td><asp:Label ID="labQQ" runat="server" /></td></tr>
  <tr><td>游戏名称：</td><td><asp:DropDownList ID="ddlGame" runat="server" OnSelectedIndexChanged="ddlGame_SelectedIndexChanged" /></td></tr>
  <tr><td>游戏信息：</td><td><asp:TextBox ID="txtGameMessage" runat="server" TextMode="MultiLine" Rows="3" Columns="50" />（区服、角色名、职业等）</td></tr>
  <tr><td>游戏账号：</td><td><asp:TextBox ID="txtBGameID" runat="server" /></td></tr>
  <tr><td>代练任务：</td><td>
    <asp:TextBox ID="txtDay" runat="server" Width="40" />天
    <asp:DropDownList ID="ddlLeave" runat="server"><asp:ListItem Value="等级">等级</asp:ListItem></asp:DropDownList>
    从<asp:TextBox ID="txtStart" runat="server" Width="40" />级到<asp:TextBox ID="txtEnd" runat="server" Width="40" />级</td></tr>
  <tr><td>延时天数：</td><td><asp:TextBox ID="txtDelayTime" runat="server" Width="40" />天</td></tr>
  <tr><td>开始时间：</td><td><uc1:datex ID="datex1" runat="server" /></td></tr>
  <tr><td>代练时段：</td><td><asp:RadioButtonList ID="rbtModeTime" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
    <asp:ListItem Selected="True">全天</asp:ListItem><asp:ListItem>白天</asp:ListItem><asp:ListItem>晚上</asp:ListItem></asp:RadioButtonList></td></tr>
  <tr><td>联系QQ：</td><td><asp:TextBox ID="txtQQ" runat="server" />
    <asp:RegularExpressionValidator ID="RevQQ" runat="server" ControlToValidate="txtQQ" ValidationExpression="\d{5,12}" ErrorMessage="QQ号码格式不正确" Display="Dynamic" /></td></tr>
  <tr><td>手机：</td><td><asp:TextBox ID="txtMobile" runat="server" />
    <asp:RegularExpressionValidator ID="RevMobile" runat="server" ControlToValidate="txtMobile" ValidationExpression="1\d{10}" ErrorMessage="手机号码格式不正确" Display="Dynamic" /></td></tr>
  <tr><td>电话：</td><td><asp:TextBox ID="txtPhone" runat="server" />
    <asp:RegularExpressionValidator ID="RevPhone" runat="server" ControlToValidate="txtPhone" ValidationExpression="\d{3,4}-?\d{7,8}" ErrorMessage="电话号码格式不正确" Display="Dynamic" /></td></tr>
  <tr><td>工作室名称：</td><td><asp:TextBox ID="txtPracticeName" runat="server" /></td></tr>
  <tr><td>工作室编号：</td><td><asp:TextBox ID="txtPracticeID" runat="server" OnInit="txtPracticeID_Init" /></td></tr>
  <tr><td>代练价格：</td><td><asp:TextBox ID="txtPay" runat="server" Width="60" />元</td></tr>
  <tr><td>点卡：</td><td><asp:RadioButtonList ID="rbtCard" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
    <asp:ListItem>顾客提供</asp:ListItem><asp:ListItem>工作室提供</asp:ListItem></asp:RadioButtonList></td></tr>
  <tr><td><a href="DOrder.aspx" target="_blank">代练协议</a>：</td><td><asp:TextBox ID="txtAgreemet" runat="server" TextMode="MultiLine" Rows="4" Columns="50" /></td></tr>
  <tr><td></td><td><asp:Button ID="btnUpLoad" runat="server" Text="提交订单" OnClick="btnUpLoad_Click" /></td></tr>
</table>
<div id="footer"><asp:Literal ID="Literal1" runat="server" /></div>
</form>
</body>
</html>
