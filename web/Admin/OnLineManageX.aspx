<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_OnLineManageX" %>
<!DOCTYPE html>
<html>
<head><title>在线客服</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<asp:GridView ID="grvCustom" runat="server" AutoGenerateColumns="false" CellPadding="4" style="margin:20px"
    OnRowCommand="grvCustom_RowCommand" OnRowEditing="grvCustom_RowEditing" OnRowDataBound="grvCustom_RowDataBound">
  <Columns>
    <asp:BoundField DataField="RealName" HeaderText="客服名称" />
    <asp:BoundField DataField="CustomQQ" HeaderText="客服QQ" />
    <asp:TemplateField HeaderText="操作">
      <ItemTemplate><asp:LinkButton ID="lnkEdit" runat="server" CommandName="edit" CommandArgument='<%# Eval("CustomID") %>'>修改</asp:LinkButton></ItemTemplate>
    </asp:TemplateField>
  </Columns>
</asp:GridView>
<table border="1" cellpadding="4" style="border-collapse:collapse;margin:20px">
  <tr><th colspan="2">修改客服</th></tr>
  <tr><td>客服名称：</td><td><asp:TextBox ID="txtRealName" runat="server" /></td></tr>
  <tr><td>客服QQ：</td><td><asp:TextBox ID="txtCustomQQ" runat="server" /></td></tr>
  <tr><td colspan="2" style="text-align:center"><asp:Button ID="btnEdit" runat="server" Text="修改" OnClick="btnEdit_Click" /></td></tr>
</table>
</form>
</body>
</html>
