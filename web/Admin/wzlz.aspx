<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_wzlz" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>网站留言管理</title>
<script type="text/javascript">
function slcNo_click() {
  var boxes = document.getElementsByName("checkboxname");
  for (var i = 0; i < boxes.length; i++) { if (boxes[i].checked) return confirm("你确定要删除所选择的留言吗？"); }
  alert("请选择要删除的留言！");
  return false;
}
</script>
</head>
<body style="font-size:12px">
<form id="form1" runat="server">
<asp:GridView ID="grvLeaveword" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10"
  Width="100%" CellPadding="3" OnRowCommand="grvLeaveword_RowCommand" OnRowDataBound="grvLeaveword_RowDataBound"
  OnRowDeleting="grvLeaveword_RowDeleting" OnRowEditing="grvLeaveword_RowEditing">
  <PagerSettings Visible="False" />
  <HeaderStyle BackColor="#449AE8" ForeColor="White" />
  <Columns>
    <asp:TemplateField HeaderText="选择"><ItemTemplate><input type="checkbox" name="checkboxname" value='<%# Eval("LeaveID") %>' /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="留言主题"><ItemTemplate><a href='wzlz.aspx?id=<%# Eval("LeaveID") %>'><%# HttpUtility.HtmlEncode(Eval("LeaveTitle").ToString()) %></a></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="昵称"><ItemTemplate><%# HttpUtility.HtmlEncode(Eval("NickName").ToString()) %></ItemTemplate></asp:TemplateField>
    <asp:BoundField DataField="LeaveTime" HeaderText="留言时间" />
    <asp:TemplateField HeaderText="已回复"><ItemTemplate><%# Eval("IsReply").ToString() == "1" ? "是" : "否" %></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="操作">
      <ItemTemplate>
        <asp:LinkButton ID="editBtn" runat="server" CommandName="edit" CommandArgument='<%# Eval("LeaveID") %>'>回复</asp:LinkButton>
        <asp:LinkButton ID="deleteBtn" runat="server" CommandName="delete" CommandArgument='<%# Eval("LeaveID") %>'>删除</asp:LinkButton>
      </ItemTemplate>
    </asp:TemplateField>
  </Columns>
  <EmptyDataTemplate>没有留言</EmptyDataTemplate>
</asp:GridView>
<div style="margin:6px 0">
  <asp:Label ID="labCurrentIndex" runat="server" />
  <asp:LinkButton ID="lnkFirst" runat="server" CommandArgument="first" OnClick="PagerButtonClick">首页</asp:LinkButton>
  <asp:LinkButton ID="lnkPrev" runat="server" CommandArgument="prev" OnClick="PagerButtonClick">上一页</asp:LinkButton>
  <asp:LinkButton ID="lnkNext" runat="server" CommandArgument="next" OnClick="PagerButtonClick">下一页</asp:LinkButton>
  <asp:LinkButton ID="lnkLast" runat="server" CommandArgument="last" OnClick="PagerButtonClick">尾页</asp:LinkButton>
  转到第<asp:TextBox ID="txtGoPage" runat="server" Width="30" />页
  <asp:Button ID="btnGO" runat="server" Text="GO" OnClick="btnGO_Click" />
  <asp:Button ID="btnDelete" runat="server" Text="删除所选" OnClick="btnDelete_Click" />
</div>
<table border="1" cellpadding="4" style="border-collapse:collapse">
  <tr><th colspan="2">留言内容及回复</th></tr>
  <tr><td>昵称：</td><td><asp:TextBox ID="txtNickName" runat="server" ReadOnly="true" /></td></tr>
  <tr><td>留言主题：</td><td><asp:TextBox ID="txtLeaveTitle" runat="server" ReadOnly="true" Width="300" /></td></tr>
  <tr><td>QQ：</td><td><asp:TextBox ID="txtQQ" runat="server" ReadOnly="true" /></td></tr>
  <tr><td>E-mail：</td><td><asp:TextBox ID="txtEmail" runat="server" ReadOnly="true" /></td></tr>
  <tr><td>留言内容：</td><td><asp:Label ID="labLeaveBody" runat="server" /></td></tr>
  <tr><td>回复内容：</td><td><asp:TextBox ID="txtReplyContent" runat="server" TextMode="MultiLine" Rows="4" Width="300" ReadOnly="true" /></td></tr>
  <tr><td colspan="2" style="text-align:center"><asp:Button ID="btnEdit" runat="server" Text="回复" OnClick="btnEdit_Click" /></td></tr>
</table>
</form>
</body>
</html>
