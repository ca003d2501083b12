<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_MessageOrder" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>客户拍单</title>
<script type="text/javascript">
function slcNo_click() {
  var boxes = document.getElementsByName("checkboxname");
  for (var i = 0; i < boxes.length; i++) { if (boxes[i].checked) return confirm("你确定要删除所选择的数据项吗？"); }
  alert("请先选择拍单！");
  return false;
}
</script>
</head>
<body style="font-size:12px">
<form id="form1" runat="server">
<asp:Panel ID="panMessage" runat="server">
  <table border="1" cellpadding="3" style="border-collapse:collapse;margin-bottom:8px">
    <tr><th colspan="2">拍单详细信息 <asp:LinkButton ID="linkClose" runat="server" OnClick="linkClose_Click">关闭</asp:LinkButton></th></tr>
    <tr><td>编号：</td><td><asp:Label ID="labMessageID" runat="server" /></td></tr>
    <tr><td>标题：</td><td><asp:Label ID="labMessageLine" runat="server" /></td></tr>
    <tr><td>游戏：</td><td><asp:Label ID="labGameName" runat="server" /></td></tr>
    <tr><td>QQ：</td><td><asp:Label ID="labQQ" runat="server" /></td></tr>
    <tr><td>电话：</td><td><asp:Label ID="labPhone" runat="server" /></td></tr>
    <tr><td>要求：</td><td><asp:Label ID="labOrder" runat="server" /></td></tr>
    <tr><td>时间：</td><td><asp:Label ID="labTime" runat="server" /></td></tr>
  </table>
</asp:Panel>
<asp:GridView ID="grvMessage" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="15" Width="100%" CellPadding="3"
  OnRowCommand="grvMessage_RowCommand" OnRowDataBound="grvMessage_RowDataBound" OnRowDeleting="grvMessage_RowDeleting">
  <PagerSettings Visible="False" />
  <HeaderStyle BackColor="#449AE8" ForeColor="White" />
  <Columns>
    <asp:TemplateField HeaderText="选择"><ItemTemplate><input type="checkbox" name="checkboxname" value='<%# Eval("MessageID") %>' /></ItemTemplate></asp:TemplateField>
    <asp:BoundField DataField="MessageID" HeaderText="编号" />
    <asp:HyperLinkField DataTextField="MessageLine" DataNavigateUrlFields="MessageID" DataNavigateUrlFormatString="MessageOrder.aspx?id={0}" HeaderText="标题" />
    <asp:BoundField DataField="GameName" HeaderText="游戏" />
    <asp:BoundField DataField="MessageQQ" HeaderText="QQ" />
    <asp:BoundField DataField="MessageTime" HeaderText="时间" />
    <asp:TemplateField HeaderText="操作"><ItemTemplate>
      <a href='MessageOrder.aspx?id=<%# Eval("MessageID") %>'>查看</a>
      <asp:LinkButton ID="deleteBtn" runat="server" CommandName="delete" CommandArgument='<%# Eval("MessageID") %>'>删除</asp:LinkButton>
    </ItemTemplate></asp:TemplateField>
  </Columns>
  <EmptyDataTemplate>没有拍单</EmptyDataTemplate>
</asp:GridView>
<div style="margin:6px 0">
  <asp:Label ID="SumPage" runat="server" />
  <asp:LinkButton ID="FistPage" runat="server" OnClick="FistPage_Click">首页</asp:LinkButton>
  <asp:LinkButton ID="PrevPage" runat="server" OnClick="PrevPage_Click">上一页</asp:LinkButton>
  <asp:LinkButton ID="NextPage" runat="server" OnClick="NextPage_Click">下一页</asp:LinkButton>
  <asp:LinkButton ID="LastPage" runat="server" OnClick="LastPage_Click">尾页</asp:LinkButton>
  <asp:Label ID="FenList" runat="server" />
  <asp:TextBox ID="FreePage" runat="server" Width="30" />
  <asp:Button ID="GoToPage" runat="server" Text="GO" OnClick="GoToPage_Click" EnableViewState="false" />
</div>
<div style="margin:6px 0">所选拍单：<asp:Button ID="btnDelete" runat="server" Text="删除" OnClick="btnDelete_Click" /></div>
</form>
</body>
</html>
