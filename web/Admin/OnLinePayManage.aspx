<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_OnLinePayManage" %>
<!DOCTYPE html>
<html>
<head><title>在线支付设置</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<asp:GridView ID="grvOnlinePay" runat="server" AutoGenerateColumns="false" CellPadding="4" style="margin:20px"
    OnRowCommand="grvOnlinePay_RowCommand" OnRowEditing="grvOnlinePay_RowEditing">
  <Columns>
    <asp:BoundField DataField="OnlineName" HeaderText="支付接口" />
    <asp:BoundField DataField="OnlineIntro" HeaderText="商户编号" />
    <asp:BoundField DataField="OnlineAccount" HeaderText="收款账号" />
    <asp:TemplateField HeaderText="状态">
      <ItemTemplate><asp:LinkButton ID="lnkDefault" runat="server" CommandName="IsDefault" CommandArgument='<%# Eval("OnlinePayID") %>'><%# Eval("IsDefault").ToString() == "1" ? "已开启" : "已关闭" %></asp:LinkButton></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="操作">
      <ItemTemplate><asp:LinkButton ID="lnkEdit" runat="server" CommandName="edit" CommandArgument='<%# Eval("OnlinePayID") %>'>修改</asp:LinkButton></ItemTemplate>
    </asp:TemplateField>
  </Columns>
</asp:GridView>
<table border="1" cellpadding="4" style="border-collapse:collapse;margin:20px">
  <tr><th colspan="2">修改支付接口 <asp:Label ID="labOnlineName" runat="server" /></th></tr>
  <tr><td>商户编号：</td><td><asp:TextBox ID="txtOnlineIntro" runat="server" Width="300" /></td></tr>
  <tr><td>收款账号：</td><td><asp:TextBox ID="txtOnlineAccount" runat="server" Width="300" /></td></tr>
  <tr><td>密钥：</td><td><asp:TextBox ID="txtOnlineKey" runat="server" Width="300" /></td></tr>
  <tr><td colspan="2" style="text-align:center"><asp:Button ID="btnEdit" runat="server" Text="修改" OnClick="btnEdit_Click" /></td></tr>
</table>
</form>
</body>
</html>
