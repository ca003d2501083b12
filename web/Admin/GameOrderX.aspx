<%@ Page Language="C#" AutoEventWireup="true" ValidateRequest="false" Inherits="Admin_GameOrderX" %>
<%@ Register Assembly="CuteEditor" Namespace="CuteEditor" TagPrefix="CE" %>
<!DOCTYPE html>
<html>
<head><title>代练下单协议</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<table border="1" cellpadding="4" style="border-collapse:collapse;margin:20px;width:90%">
  <tr><th>代练下单协议</th></tr>
  <tr><td><CE:Editor ID="editAgreeBody" runat="server" Width="100%" Height="400px" /></td></tr>
  <tr><td style="text-align:center"><asp:Button ID="btnSave" runat="server" Text="保存" OnClick="btnSave_Click" /></td></tr>
</table>
</form>
</body>
</html>
