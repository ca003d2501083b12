<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_AddGuang" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><title>广告管理</title></head>
<body style="font-size:12px">
<form id="form1" runat="server" enctype="multipart/form-data">
<table border="1" cellpadding="4" style="border-collapse:collapse;margin:20px">
  <tr><th colspan="2">横幅广告（JPG 图片，不超过200K，宽度缩放为591像素）</th></tr>
  <tr><td>广告图片一：</td><td><asp:FileUpload ID="UpPhoto1" runat="server" /> <asp:Button ID="btnSave1" runat="server" Text="上传" OnClick="btnSave1_Click" /></td></tr>
  <tr><td>广告图片二：</td><td><asp:FileUpload ID="UpPhoto2" runat="server" /> <asp:Button ID="btnSave2" runat="server" Text="上传" OnClick="btnSave2_Click" /></td></tr>
</table>
<table border="1" cellpadding="4" style="border-collapse:collapse;margin:20px">
  <tr><th colspan="2">对联浮动广告</th></tr>
  <tr><td>广告类型：</td><td><asp:RadioButtonList ID="G_LeiX" runat="server" RepeatDirection="Horizontal">
      <asp:ListItem Value="0" Selected="True">图片</asp:ListItem><asp:ListItem Value="1">Flash</asp:ListItem></asp:RadioButtonList></td></tr>
  <tr><td>广告文件：</td><td><asp:FileUpload ID="UpPhoto3" runat="server" /></td></tr>
  <tr><td>宽度：</td><td><asp:TextBox ID="G_kuan" runat="server" Width="60" /> 高度：<asp:TextBox ID="G_gao" runat="server" Width="60" /> （不填为80×250）</td></tr>
  <tr><td>链接地址：</td><td><asp:TextBox ID="G_link" runat="server" Width="300" /></td></tr>
  <tr><td>提示文字：</td><td><asp:TextBox ID="G_tishi" runat="server" Width="300" /></td></tr>
  <tr><td>打开方式：</td><td><asp:RadioButtonList ID="G_MuB" runat="server" RepeatDirection="Horizontal">
      <asp:ListItem Value="_blank" Selected="True">新窗口</asp:ListItem><asp:ListItem Value="_self">原窗口</asp:ListItem></asp:RadioButtonList></td></tr>
  <tr><td>启用广告：</td><td><asp:CheckBox ID="G_QiY" runat="server" Checked="true" Text="启用（不勾选则禁用对联广告）" /></td></tr>
  <tr><td colspan="2" style="text-align:center"><asp:Button ID="BtnDuiLian" runat="server" Text="生成广告" OnClick="BtnDuiLian_Click" /></td></tr>
</table>
</form>
</body>
</html>
