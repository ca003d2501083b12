<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="PayMoney" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">充值汇款说明</div>
<asp:GridView ID="grvMoney" runat="server" AutoGenerateColumns="false" Width="100%">
  <Columns>
    <asp:BoundField DataField="PayMentName" HeaderText="汇款方式" />
    <asp:BoundField DataField="PayMentDetail" HeaderText="帐户信息" HtmlEncode="false" />
    <asp:TemplateField>
      <ItemTemplate><%# Eval("Url").ToString() == "" ? "" : "<img src='" + Eval("Url").ToString().Replace("\\", "/").TrimStart('/') + "' alt='' />" %></ItemTemplate>
    </asp:TemplateField>
  </Columns>
</asp:GridView>
<p>在线支付：<a href="Alipay.aspx">支付宝</a> | <a href="NetPayWangYin.aspx">网银在线</a> | <a href="bill.aspx">发票说明</a></p>
</asp:Content>
