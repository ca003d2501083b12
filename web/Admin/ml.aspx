<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_ml" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>代练游戏管理</title>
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
  <tr><th style="background:#449AE8;color:#fff">代练游戏管理</th></tr>
  <tr><td>
    <asp:GridView ID="grvGame" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" Width="100%"
        OnRowDataBound="grvGame_RowDataBound" OnRowCommand="grvGame_RowCommand"
        OnRowDeleting="grvGame_RowDeleting" OnRowEditing="grvGame_RowEditing">
      <PagerSettings Visible="false" />
      <Columns>
        <asp:TemplateField HeaderText="选择"><ItemTemplate><input type="checkbox" name="checkboxname" value="<%# Eval("GameID") %>" /></ItemTemplate></asp:TemplateField>
        <asp:BoundField DataField="GameName" HeaderText="游戏名称" />
        <asp:BoundField DataField="GameRank" HeaderText="最高级别" />
        <asp:TemplateField HeaderText="操作"><ItemTemplate>
          <asp:LinkButton ID="editBtn" runat="server" CommandName="edit" CommandArgument='<%# Eval("GameID") %>' Text="编辑" />
          <asp:LinkButton ID="deleteBtn" runat="server" CommandName="delete" CommandArgument='<%# Eval("GameID") %>' Text="删除" />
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
  <tr><th style="background:#449AE8;color:#fff">编辑游戏</th></tr>
  <tr><td>游戏名称：<asp:TextBox ID="txtGameName" runat="server" Width="200" />
    最高级别：<asp:TextBox ID="txtGameRank" runat="server" Width="80" />
    <asp:Button ID="btnEdit" runat="server" Text="保存修改" OnClick="btnEdit_Click" />
    <asp:Button ID="btnCancle" runat="server" Text="取消" OnClick="btnCancle_Click" /></td></tr>
</table>
</form>
</body>
</html>
