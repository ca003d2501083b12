<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_AdminZuAdd" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>添加管理组</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<asp:Literal ID="Literal1" runat="server" />
<table id="errr" style="margin:20px">
  <tr><td>管理组名称：</td><td><asp:TextBox ID="RoleName" runat="server" /></td></tr>
  <tr><td valign="top">权限：</td><td>
    <asp:CheckBoxList ID="RoleList" runat="server" RepeatColumns="3">
      <asp:ListItem Value="1000">网站管理</asp:ListItem>
      <asp:ListItem Value="1001">公告管理</asp:ListItem>
      <asp:ListItem Value="1002">广告服务</asp:ListItem>
      <asp:ListItem Value="1003">游戏管理</asp:ListItem>
      <asp:ListItem Value="1004">帮助管理</asp:ListItem>
      <asp:ListItem Value="1005">网站留言板</asp:ListItem>
      <asp:ListItem Value="1006">游戏关注统计</asp:ListItem>
      <asp:ListItem Value="1007">客服管理</asp:ListItem>
      <asp:ListItem Value="1008">在线支付设置</asp:ListItem>
      <asp:ListItem Value="1009">汇款方式</asp:ListItem>
      <asp:ListItem Value="1010">工作动态管理</asp:ListItem>
      <asp:ListItem Value="1011">代练协议</asp:ListItem>
      <asp:ListItem Value="2000">代练订单</asp:ListItem>
      <asp:ListItem Value="2001">汇款管理</asp:ListItem>
      <asp:ListItem Value="2002">客户拍单</asp:ListItem>
      <asp:ListItem Value="3000">加盟条款</asp:ListItem>
      <asp:ListItem Value="3001">代练工作室</asp:ListItem>
      <asp:ListItem Value="3002">担保订单</asp:ListItem>
      <asp:ListItem Value="3003">工作室汇款</asp:ListItem>
      <asp:ListItem Value="3004">站内留言</asp:ListItem>
      <asp:ListItem Value="4000">管理员列表</asp:ListItem>
      <asp:ListItem Value="4001">管理组列表</asp:ListItem>
      <asp:ListItem Value="5000">皮肤管理</asp:ListItem>
      <asp:ListItem Value="5001">添加皮肤</asp:ListItem>
      <asp:ListItem Value="6001">空间占用</asp:ListItem>
    </asp:CheckBoxList>
  </td></tr>
  <tr><td colspan="2"><asp:Button ID="btnAdd" runat="server" Text="添加管理组" OnClick="btnAdd_Click" /> <a href="AdminZu.aspx">管理组列表</a></td></tr>
</table>
</form>
</body>
</html>
