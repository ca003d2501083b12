<%@ Page Language="C#" AutoEventWireup="true" ValidateRequest="false" Inherits="Admin_hydt" %>
<%@ Register Assembly="CuteEditor" Namespace="CuteEditor" TagPrefix="CE" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>工作动态管理</title>
<script type="text/javascript">
function slcNo_click() {
  var boxes = document.getElementsByName('checkboxname');
  for (var i = 0; i < boxes.length; i++) if (boxes[i].checked) return confirm('你确定要删除所选择的数据项吗？');
  alert('请先选择要删除的数据项！'); return false;
}
</script>
</head>
<body>
<form id="form1" runat="server">
<table width="98%" border="0" align="center" cellpadding="3" cellspacing="1" style="font-size:12px">
  <tr><th style="background:#449AE8;color:#fff">工作动态管理</th></tr>
  <tr><td>
    <asp:GridView ID="grvMoveMent" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" Width="100%"
        OnRowDataBound="grvMoveMent_RowDataBound" OnRowCommand="grvMoveMent_RowCommand"
        OnRowDeleting="grvMoveMent_RowDeleting" OnRowEditing="grvMoveMent_RowEditing">
      <PagerSettings Visible="false" />
      <Columns>
        <asp:TemplateField HeaderText="选择"><ItemTemplate><input type="checkbox" name="checkboxname" value="<%# Eval("MoveMentID") %>" /></ItemTemplate></asp:TemplateField>
        <asp:BoundField DataField="MoveMentTitle" HeaderText="动态标题" />
        <asp:BoundField DataField="MoveMentTime" HeaderText="发布时间" />
        <asp:TemplateField HeaderText="操作"><ItemTemplate>
          <asp:LinkButton ID="editBtn" runat="server" CommandName="edit" CommandArgument='<%# Eval("MoveMentID") %>' Text="编辑" />
          <asp:LinkButton ID="deleteBtn" runat="server" CommandName="delete" CommandArgument='<%# Eval("MoveMentID") %>' Text="删除" />
        </ItemTemplate></asp:TemplateField>
      </Columns>
    </asp:GridView>
  </td></tr>
  <tr><td>
    <asp:Label ID="labCurrentIndex" runat="server" />
    <asp:LinkButton ID="btnFirst" runat="server" CommandArgument="first" OnClick="PagerButtonClick" Text="首页" />
    <asp:LinkButton ID="btnPrev" runat="server" CommandArgument="prev" OnClick="PagerButtonClick" Text="上一页" />
    <asp:LinkButton ID="btnNext" runat="server" CommandArgument="next" OnClick="PagerButtonClick" Text="下一页" />
    <asp:LinkButton ID="btnLast" runat="server" CommandArgument="last" OnClick="PagerButtonClick" Text="尾页" />
    转到第<asp:TextBox ID="txtGoPage" runat="server" Width="30" />页
    <asp:Button ID="btnGO" runat="server" Text="GO" OnClick="btnGO_Click" />
    <asp:Button ID="btnDelete" runat="server" Text="删除所选" OnClick="btnDelete_Click" />
  </td></tr>
  <tr><th style="background:#449AE8;color:#fff">编辑动态</th></tr>
  <tr><td>动态标题：<asp:TextBox ID="txtMoveMentTitle" runat="server" Width="400" /></td></tr>
  <tr><td><CE:Editor ID="editMoveMentBody" runat="server" Width="600" Height="300" /></td></tr>
  <tr><td><asp:Button ID="btnEdit" runat="server" Text="保存修改" OnClick="btnEdit_Click" /></td></tr>
</table>
</form>
</body>
</html>
