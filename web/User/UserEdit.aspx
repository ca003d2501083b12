<%@ Page Language="C#" AutoEventWireup="false" ValidateRequest="false" Inherits="User_UserEdit" %>
<%@ Register Assembly="CuteEditor" Namespace="CuteEditor" TagPrefix="CE" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>修改资料</title>
<link href="../App_Themes/Win/StyleSheet.css" rel="stylesheet" type="text/css" /></head>
<body>
<form id="form1" runat="server" enctype="multipart/form-data">
<table style="width:98%;border:1px solid #99bbe8;padding:6px">
  <tr><th colspan="2">修改代练吧资料</th></tr>
  <tr><td>代练吧编号：</td><td><asp:Label ID="userid" runat="server" /></td></tr>
  <tr><td>代练吧名称：</td><td><asp:Label ID="username" runat="server" /></td></tr>
  <tr><td>原密码：</td><td><asp:TextBox ID="jiumm" runat="server" TextMode="Password" /> 不修改密码请留空</td></tr>
  <tr><td>新密码：</td><td><asp:TextBox ID="xmm" runat="server" TextMode="Password" /></td></tr>
  <tr><td>确认新密码：</td><td><asp:TextBox ID="cxmm" runat="server" TextMode="Password" />
    <asp:CompareValidator ID="cvmm" runat="server" ControlToValidate="cxmm" ControlToCompare="xmm" ErrorMessage="两次输入的新密码不一致" Display="Dynamic" /></td></tr>
  <tr><td>所在区域：</td><td><asp:DropDownList ID="szqy" runat="server" /></td></tr>
  <tr><td>代练吧图标：</td><td><asp:TextBox ID="uptu" runat="server" Width="300" />
    <input type="file" id="userup" runat="server" onchange="document.getElementById('uptu').value=this.value;" /></td></tr>
  <tr><td>代练吧简介：</td><td><asp:TextBox ID="dlbjs" runat="server" Width="400" /></td></tr>
  <tr><td>详细介绍：</td><td><CE:Editor ID="xijs" runat="server" Width="600" Height="260" /></td></tr>
  <tr><td>QQ：</td><td><asp:TextBox ID="oicq" runat="server" /></td></tr>
  <tr><td>电话：</td><td><asp:TextBox ID="dianhua" runat="server" /></td></tr>
  <tr><td>手机：</td><td><asp:TextBox ID="shouji" runat="server" /></td></tr>
  <tr><td>电子邮件：</td><td><asp:TextBox ID="youjian" runat="server" Width="250" /></td></tr>
  <tr><td colspan="2" style="text-align:center"><asp:HiddenField ID="userip" runat="server" /><asp:Button ID="Button1" runat="server" Text="保存修改" /></td></tr>
</table>
</form>
</body>
</html>
