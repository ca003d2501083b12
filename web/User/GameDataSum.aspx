<%@ Page Language="C#" AutoEventWireup="false" Inherits="User_GameDataSum" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>游戏统计</title>
<link href="../App_Themes/Win/StyleSheet.css" rel="stylesheet" type="text/css" /></head>
<body>
<form id="form1" runat="server">
<table style="width:98%;border:1px solid #99bbe8;padding:6px">
  <tr><th style="width:160px">游戏名称</th><th>所占比例</th></tr>
<asp:Repeater ID="Repeater1" runat="server">
  <ItemTemplate>
  <tr>
    <td><%# Eval("GameName") %></td>
    <td><div style="display:inline-block;width:70%"><div style="background:#99bbe8;height:12px;width:<asp:Literal ID="Wid" runat="server" />"></div></div> <asp:Label ID="bi" runat="server" /></td>
  </tr>
  </ItemTemplate>
</asp:Repeater>
</table>
</form>
</body>
</html>
