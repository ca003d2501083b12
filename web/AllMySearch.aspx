<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="AllMySearch" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">拍单</div>
<asp:GridView ID="grvSearch" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" GridLines="None" Width="100%">
  <PagerSettings Visible="false" />
  <Columns>
    <asp:TemplateField HeaderText="游戏"><ItemTemplate><%# Server.HtmlEncode(Eval("GameName").ToString()) %></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="线路"><ItemTemplate><%# Server.HtmlEncode(Eval("MessageLine").ToString()) %></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="需求"><ItemTemplate><a href='SearchGame.aspx?ID=<%# Eval("MessageID") %>'><%# Server.HtmlEncode(PartSubString(Eval("MessageOrder").ToString())) %></a></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="发布时间"><ItemTemplate><%# Eval("MessageTime", "{0:yyyy-MM-dd}") %><%# Date((DateTime)Eval("MessageTime")) %></ItemTemplate></asp:TemplateField>
  </Columns>
</asp:GridView>
<div>
  <asp:Label ID="SumPage" runat="server" />
  <asp:LinkButton ID="FistPage" runat="server" OnClick="FistPage_Click" Text="首页" />
  <asp:LinkButton ID="PrevPage" runat="server" OnClick="PrevPage_Click" Text="上一页" />
  <asp:LinkButton ID="NextPage" runat="server" OnClick="NextPage_Click" Text="下一页" />
  <asp:LinkButton ID="LastPage" runat="server" OnClick="LastPage_Click" Text="尾页" />
  <asp:Label ID="FenList" runat="server" />
  <asp:TextBox ID="FreePage" runat="server" Width="30" />
  <asp:Button ID="GoToPage" runat="server" Text="GO" OnClick="GoToPage_Click" EnableViewState="false" />
</div>
</asp:Content>
