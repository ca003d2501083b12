<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="NetPayWangYin" %>
<asp:Content ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">网银在线充值</div>
<table cellspacing="0" cellpadding="4">
  <tr><td>订单编号：</td><td><asp:TextBox ID="PayID" runat="server" /></td></tr>
  <tr><td>付款人：</td><td><asp:TextBox ID="PayName" runat="server" /></td></tr>
  <tr><td>支付金额：</td><td><asp:TextBox ID="T_price" runat="server" Width="80" />元</td></tr>
  <tr><td></td><td><asp:Button ID="Button1" runat="server" Text="去网银在线付款" OnClick="Button1_Click" /></td></tr>
</table>
<p>其他付款方式：<a href="Alipay.aspx">支付宝</a> | <a href="PayMoney.aspx">银行汇款</a></p>
</asp:Content>
