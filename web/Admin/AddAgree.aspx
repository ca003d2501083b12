<%@ Page Language="C#" AutoEventWireup="true" ValidateRequest="false" Inherits="Admin_AddAgree" %>
<!DOCTYPE html>
<html>
<head><title>用户协议</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<table border="1" cellpadding="4" style="border-collapse:collapse;margin:20px;width:90%">
  <tr><th>用户协议</th></tr>
  <tr><td><asp:TextBox ID="txtAgreeBody" runat="server" TextMode="MultiLine" Rows="20" Width="100%" /></td></tr>
  <tr><td style="text-align:center"><asp:Button ID="btnSave" runat="server" Text="保存" OnClick="btnSave_Click" /></td></tr>
</table>
</form>
</body>
</html>
