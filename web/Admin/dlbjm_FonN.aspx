<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_dlbjm_FonN" %>
<!DOCTYPE html>
<html>
<head><title>加盟联系电话</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<asp:Literal ID="Literal1" runat="server" />
<div id="Errr">
<table border="1" cellpadding="4" style="border-collapse:collapse;margin:20px">
  <tr><th colspan="2">联系电话</th></tr>
  <asp:Repeater ID="Repeater1" runat="server" OnItemCommand="Repeater1_ItemCommand">
    <ItemTemplate>
  <tr><td>电话：</td><td><asp:TextBox ID="dianhua" runat="server" Width="300" Text='<%# Eval("CompanyPhone") %>' />
      <asp:LinkButton ID="Edit" runat="server" CommandName="Edit" CommandArgument='<%# Eval("CompanyID") %>'>修改</asp:LinkButton></td></tr>
    </ItemTemplate>
  </asp:Repeater>
</table>
</div>
</form>
</body>
</html>
