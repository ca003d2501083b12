<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_Online" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>在线支付记录</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<h3>在线支付记录 <a href="wanPay.aspx">汇款记录</a></h3>
<asp:SqlDataSource ID="sdsOnline" runat="server" ConnectionString="<%$ ConnectionStrings:SQLCONNECTIONSTRING %>"
  SelectCommand="SELECT OnlineID,BusinessID,PayName,Money,OnlineState,OnlineTime FROM wan_Online ORDER BY OnlineID DESC" />
<asp:GridView ID="grvOnline" runat="server" DataSourceID="sdsOnline" AutoGenerateColumns="False" AllowPaging="True" PageSize="20" Width="100%" CellPadding="3">
  <HeaderStyle BackColor="#449AE8" ForeColor="White" />
  <Columns>
    <asp:BoundField DataField="OnlineID" HeaderText="编号" />
    <asp:HyperLinkField DataTextField="BusinessID" DataNavigateUrlFields="BusinessID" DataNavigateUrlFormatString="wanPay.aspx?id={0}" HeaderText="订单编号" />
    <asp:BoundField DataField="PayName" HeaderText="付款人" />
    <asp:BoundField DataField="Money" HeaderText="金额" DataFormatString="{0:0.00}" />
    <asp:TemplateField HeaderText="状态"><ItemTemplate><%# Eval("OnlineState").ToString() == "1" ? "已支付" : "未支付" %></ItemTemplate></asp:TemplateField>
    <asp:BoundField DataField="OnlineTime" HeaderText="时间" />
  </Columns>
  <EmptyDataTemplate>没有在线支付记录</EmptyDataTemplate>
</asp:GridView>
</form>
</body>
</html>
