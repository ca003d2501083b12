<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_lyshowN" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>查看留言</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<div id="errre">
<asp:Repeater ID="Repeater1" runat="server" OnItemDataBound="Repeater1_ItemDataBound" OnItemCommand="Repeater1_ItemCommand">
  <ItemTemplate>
    <table border="1" cellpadding="4" style="border-collapse:collapse;margin:10px;width:600px">
      <tr><th colspan="2">查看留言</th></tr>
      <tr><td style="width:80px">标题：</td><td><%# HttpUtility.HtmlEncode(Eval("LeaveTitle").ToString()) %></td></tr>
      <tr><td>收信人：</td><td><asp:Literal ID="ToWho" runat="server" /></td></tr>
      <tr><td>发信人：</td><td><asp:Literal ID="WhoTo" runat="server" /></td></tr>
      <tr><td>留言时间：</td><td><%# Eval("LeaveTime") %></td></tr>
      <tr><td>内容：</td><td><asp:Literal ID="neirong" runat="server" /></td></tr>
      <tr><td>回复：</td><td><asp:TextBox ID="huifu" runat="server" TextMode="MultiLine" Rows="5" Width="450" /></td></tr>
      <tr><td colspan="2" style="text-align:center"><asp:Button ID="queding" runat="server" Text="回复" CommandName="queding" /> <a href="ly.aspx">返回留言列表</a></td></tr>
    </table>
  </ItemTemplate>
</asp:Repeater>
</div>
<asp:Literal ID="Literal1" runat="server" />
</form>
</body>
</html>
