<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_dr" %>
<!DOCTYPE html>
<html>
<head><title>添加模板</title></head>
<body style="font-size:12px">
<form id="form1" runat="server" enctype="multipart/form-data">
<asp:Literal ID="Literal1" runat="server" />
<div id="errre">
<table border="1" cellpadding="4" style="border-collapse:collapse;margin:20px">
  <tr><th colspan="2">添加模板</th></tr>
  <tr><td>预览图：</td><td><asp:FileUpload ID="FileUp" runat="server" /> (JPG、GIF、BMP、PNG，不超过200KB)</td></tr>
  <tr><td>模板名称：</td><td><asp:TextBox ID="Mname" runat="server" /></td></tr>
  <tr><td>模板目录：</td><td>App_Themes/<asp:TextBox ID="Path" runat="server" /></td></tr>
  <tr><td>默认模板：</td><td><asp:CheckBox ID="moren" runat="server" Text="设为默认模板" /></td></tr>
  <tr><td colspan="2" style="text-align:center"><asp:Button ID="Button1" runat="server" Text="添加" OnClick="Button1_Click" /> <a href="mb.aspx">返回模板管理</a></td></tr>
</table>
</div>
</form>
</body>
</html>
