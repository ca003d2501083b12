<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="DLSearch" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">代练工作室搜索</div>
<div>
  游戏：<asp:DropDownList ID="ddlGame" runat="server" OnSelectedIndexChanged="ddlGame_SelectedIndexChanged" />
  地区：<asp:DropDownList ID="ddlAddress" runat="server" OnSelectedIndexChanged="ddlAddress_SelectedIndexChanged" />
  工作室名称：<asp:TextBox ID="txtPracticeName" runat="server" Width="120" />
  <asp:ImageButton ID="btnSearch" runat="server" AlternateText="搜索" ImageUrl="~/images/search.png" OnClick="btnSearch_Click" />
</div>
<div>
  按地区：<asp:DataList ID="dlAddress" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
    <ItemTemplate><a href='DLSearch.aspx?idd=<%# Eval("AddressID") %>&amp;adname=<%# Server.UrlEncode(Eval("AddressName").ToString()) %>'><%# Eval("AddressName") %></a>&nbsp;</ItemTemplate>
  </asp:DataList>
</div>
<div>地区：<asp:Literal ID="litAddress" runat="server" />&nbsp;&nbsp;游戏：<asp:Literal ID="litGameName" runat="server" />&nbsp;&nbsp;本页共 <asp:Literal ID="litCount" runat="server" /> 个工作室</div>
<asp:GridView ID="grvPractice" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" GridLines="None" Width="100%" OnRowDataBound="grvPractice_RowDataBound">
  <PagerSettings Visible="false" />
  <Columns>
    <asp:TemplateField HeaderText="工作室"><ItemTemplate><a href='DLPage.aspx?ID=<%# Eval("PracticeID") %>'><%# Server.HtmlEncode(Eval("PracticeName").ToString()) %></a></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="简介"><ItemTemplate><%# Server.HtmlEncode(Eval("PracticeSimple").ToString()) %></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="QQ"><ItemTemplate><%# Server.HtmlEncode(Eval("PracticeQQ").ToString()) %></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="代练游戏"><ItemTemplate><asp:DropDownList ID="Game" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="操作"><ItemTemplate>
      <a href='PracticeNotice.aspx?id=<%# Eval("PracticeID") %>&amp;name=<%# Server.UrlEncode(Eval("PracticeName").ToString()) %>'>公告</a>
      <a href='Order.aspx?ID=<%# Eval("PracticeID") %>&amp;Name=<%# Server.UrlEncode(Eval("PracticeName").ToString()) %>'>下单</a>
    </ItemTemplate></asp:TemplateField>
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
