<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="PracticeNotice" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title"><asp:Label ID="labName" runat="server" /></div>
<asp:GridView ID="grvNotice" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" ShowHeader="false" GridLines="None" Width="100%">
  <PagerSettings Visible="false" />
  <Columns>
    <asp:TemplateField><ItemTemplate><a href='Notice.aspx?ID=<%# Eval("NoticeID") %>'><%# Server.HtmlEncode(Eval("NoticeTitle").ToString()) %></a></ItemTemplate></asp:TemplateField>
    <asp:TemplateField ItemStyle-Width="90"><ItemTemplate><%# Eval("NoticeTime", "{0:yyyy-MM-dd}") %></ItemTemplate></asp:TemplateField>
  </Columns>
</asp:GridView>
<div>
  <asp:Label ID="labCurrentIndex" runat="server" />
  <asp:LinkButton ID="btnFirst" runat="server" CommandArgument="first" OnClick="PagerButtonClick" Text="首页" />
  <asp:LinkButton ID="btnPrev" runat="server" CommandArgument="prev" OnClick="PagerButtonClick" Text="上一页" />
  <asp:LinkButton ID="btnNext" runat="server" CommandArgument="next" OnClick="PagerButtonClick" Text="下一页" />
  <asp:LinkButton ID="btnLast" runat="server" CommandArgument="last" OnClick="PagerButtonClick" Text="尾页" />
  转到第<asp:TextBox ID="txtGoPage" runat="server" Width="30" />页
  <asp:Button ID="btnGO" runat="server" Text="GO" OnClick="btnGO_Click" />
</div>
</asp:Content>
