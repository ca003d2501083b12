<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_AddAdmin" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>管理员</title>
<script type="text/javascript">
function yz() {
  if (document.getElementById('AdminName').value == '' || document.getElementById('AdminPass').value == '') { alert('管理员名称和密码不能为空！'); return false; }
  return true;
}
function yzxg() { return true; }
</script>
</head>
<body style="font-size:12px">
<form id="form1" runat="server">
<asp:Literal ID="Literal1" runat="server" />
<table id="errr" style="margin:20px">
  <tr><td>管理员名称：</td><td><asp:TextBox ID="AdminName" runat="server" /></td></tr>
  <tr><td>密码：</td><td><asp:TextBox ID="AdminPass" runat="server" TextMode="Password" />（修改时不填则不改密码）</td></tr>
  <tr><td>管理组：</td><td><asp:DropDownList ID="ZuLei" runat="server" /></td></tr>
  <tr><td colspan="2"><asp:Button ID="Button1" runat="server" OnClick="Button1_Click" /> <a href="adminmian.aspx">管理员列表</a></td></tr>
</table>
</form>
</body>
</html>
