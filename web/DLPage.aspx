<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="DLPage" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<asp:Panel ID="panPractice" runat="server" Visible="false">
<div class="title"><asp:Label ID="labPracticeName" runat="server" /></div>
<table>
  <tr><td rowspan="7" valign="top"><asp:Image ID="imgPractice" runat="server" Visible="false" Width="120" /></td>
      <td>所在地区：</td><td><asp:Label ID="labAddress" runat="server" /></td></tr>
  <tr><td>简介：</td><td><asp:Label ID="labSimple" runat="server" /></td></tr>
  <tr><td>QQ：</td><td><asp:Label ID="labQQ" runat="server" /></td></tr>
  <tr><td>电话：</td><td><asp:Label ID="labPhone" runat="server" /></td></tr>
  <tr><td>手机：</td><td><asp:Label ID="labMobile" runat="server" /></td></tr>
  <tr><td>Email：</td><td><asp:Label ID="labEmail" runat="server" /></td></tr>
  <tr><td>加入时间：</td><td><asp:Label ID="labCreateTime" runat="server" /></td></tr>
</table>
<div><asp:HyperLink ID="hlOrder" runat="server" Text="我要下单" /></div>
<div class="title">工作室介绍</div>
<div><asp:Label ID="labIntro" runat="server" /></div>
<div class="title">工作室公告 <asp:HyperLink ID="hlNotice" runat="server" Text="更多..." /></div>
<asp:DataList ID="dlPrNotice" runat="server" Width="100%">
  <ItemTemplate><a href='Notice.aspx?ID=<%# Eval("NoticeID") %>'><%# Server.HtmlEncode(Eval("NoticeTitle").ToString()) %></a> <%# Eval("NoticeTime", "{0:yyyy-MM-dd}") %></ItemTemplate>
</asp:DataList>
<div class="title">代练订单</div>
<asp:GridView ID="grvBusiness" runat="server" AutoGenerateColumns="false" GridLines="None" Width="100%">
  <Columns>
    <asp:TemplateField HeaderText="订单号"><ItemTemplate><a href='Details.aspx?ID=<%# Eval("BusinessID") %>'><%# Eval("BusinessID") %></a></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="游戏"><ItemTemplate><%# Server.HtmlEncode(Eval("GameName").ToString()) %></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="代练任务"><ItemTemplate><%# Server.HtmlEncode(Eval("GameTask").ToString()) %></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="下单时间"><ItemTemplate><%# Eval("CreateTime", "{0:yyyy-MM-dd}") %></ItemTemplate></asp:TemplateField>
  </Columns>
</asp:GridView>
</asp:Panel>
</asp:Content>
