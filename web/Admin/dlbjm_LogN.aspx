<%@ Page Language="C#" AutoEventWireup="true" ValidateRequest="false" Inherits="Admin_dlbjm_LogN" %>
<%@ Register Assembly="CuteEditor" Namespace="CuteEditor" TagPrefix="CE" %>
<!DOCTYPE html>
<html>
<head><title>加盟注册条款</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<asp:Literal ID="Literal1" runat="server" />
<div id="Errr">
<table border="1" cellpadding="4" style="border-collapse:collapse;margin:20px;width:90%">
  <tr><th>标题</th><th>修改人</th><th>修改时间</th><th>操作</th></tr>
  <asp:Repeater ID="Repeater1" runat="server">
    <ItemTemplate>
  <tr><td><%# Eval("Intro") %></td><td><%# Eval("Name") %></td><td><%# Eval("AgreeTime") %></td>
      <td><a href='dlbjm_LogN.aspx?id=<%# Eval("AgreeID") %>'>修改</a></td></tr>
    </ItemTemplate>
  </asp:Repeater>
</table>
<table border="1" cellpadding="4" style="border-collapse:collapse;margin:20px;width:90%">
  <tr><th colspan="2">修改加盟注册条款</th></tr>
  <tr><td>标题：</td><td><asp:TextBox ID="title" runat="server" Width="400" /></td></tr>
  <tr><td>内容：</td><td><CE:Editor ID="zhengwen" runat="server" Width="100%" Height="300px" /></td></tr>
  <tr><td colspan="2" style="text-align:center"><asp:Button ID="queding" runat="server" Text="确定修改" OnClick="queding_Click" /></td></tr>
</table>
</div>
</form>
</body>
</html>
