<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="NetPayWangYin" %>
<asp:Content ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">网银在线充值</div>
<p>网银在线支付暂未开通，请使用 <a href="Alipay.aspx">支付宝付款</a> 或 <a href="PayMoney.aspx">银行汇款</a>。</p>
</asp:Content>
