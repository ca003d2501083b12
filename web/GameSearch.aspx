<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="GameSearch" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">代练进度查询</div>
<div>
  按游戏：<asp:DropDownList ID="ddlGame" runat="server" OnSelectedIndexChanged="ddlGame_SelectedIndexChanged" />
  <asp:Button ID="btnGame" runat="server" Text="查询" OnClick="btnGame_Click" />
  按QQ：<asp:TextBox ID="txtQQ" runat="server" Width="100" />
  <asp:Button ID="btnQQ" runat="server" Text="查询" OnClick="btnQQ_Click" />
  按订单号：<asp:TextBox ID="txtID" runat="server" Width="80" />
  <asp:Button ID="btnID" runat="server" Text="查询" OnClick="btnID_Click" />
</div>
<asp:GridView ID="grdProgress" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" GridLines="None" Width="100%" OnRowDataBound="grdProgress_RowDataBound">
  <PagerSettings Visible="false" />
  <Columns>
    <asp:TemplateField HeaderText="订单号"><ItemTemplate><a href='Details.aspx?ID=<%# Eval("BusinessID") %>'><%# Eval("BusinessID") %></a></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="游戏"><ItemTemplate><%# Server.HtmlEncode(Eval("GameName").ToString()) %></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="游戏信息"><ItemTemplate><%# Server.HtmlEncode(PartSubString(Eval("GameMessage").ToString())) %></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="状态"><ItemTemplate><asp:Literal ID="litState" runat="server" Text='<%# State(Convert.ToInt32(Eval("BusinessID"))) %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="剩余时间"><ItemTemplate><asp:Literal ID="litTime" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="详细"><ItemTemplate><a href='Details.aspx?ID=<%# Eval("BusinessID") %>'>查看</a></ItemTemplate></asp:TemplateField>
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
