<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="LeaveWord" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">留言板</div>
<asp:GridView ID="grvLeaveWord" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" ShowHeader="false" GridLines="None" Width="100%">
  <PagerSettings Visible="false" />
  <Columns>
    <asp:TemplateField><ItemTemplate>
      <div style="border-bottom:1px dashed #99bbe8;padding:4px">
        <b><%# Server.HtmlEncode(Eval("LeaveTitle").ToString()) %></b>
        &nbsp;留言人：<%# Server.HtmlEncode(Eval("NickName").ToString()) %>
        &nbsp;时间：<%# Eval("LeaveTime") %><br />
        <%# Server.HtmlEncode(Eval("LeaveBody").ToString()) %>
        <%# Eval("IsReply").ToString() == "1" ? "<br /><span style='color:#cc0000'>回复：" + Server.HtmlEncode(Eval("ReplyContent").ToString()) + "</span>" : "" %>
      </div>
    </ItemTemplate></asp:TemplateField>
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
<div class="title">我要留言</div>
<table>
  <tr><td>昵称：</td><td><asp:TextBox ID="txtNickName" runat="server" MaxLength="100" /> *</td></tr>
  <tr><td>Email：</td><td><asp:TextBox ID="txtEmail" runat="server" MaxLength="255" /></td></tr>
  <tr><td>QQ：</td><td><asp:TextBox ID="txtQQ" runat="server" MaxLength="50" /></td></tr>
  <tr><td>主题：</td><td><asp:TextBox ID="txtLeaveTitle" runat="server" MaxLength="100" Width="300" /> *</td></tr>
  <tr><td>内容：</td><td><asp:TextBox ID="txtLeaveBody" runat="server" TextMode="MultiLine" Rows="6" Width="300" /> *</td></tr>
  <tr><td></td><td>
    <asp:Button ID="btnLoad" runat="server" Text="提交留言" OnClick="btnLoad_Click" />
    <asp:Button ID="btnCancle" runat="server" Text="重新填写" OnClick="btnCancle_Click" />
  </td></tr>
</table>
</asp:Content>
