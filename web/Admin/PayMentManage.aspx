<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_PayMentManage" %>
<!DOCTYPE html>
<html>
<head><title>银行账户管理</title></head>
<body style="font-size:12px">
<form id="form1" runat="server" enctype="multipart/form-data">
<asp:GridView ID="grvPayMent" runat="server" AutoGenerateColumns="false" CellPadding="4" style="margin:20px"
    OnRowCommand="grvPayMent_RowCommand" OnRowEditing="grvPayMent_RowEditing" OnRowDataBound="grvPayMent_RowDataBound">
  <Columns>
    <asp:BoundField DataField="PayMentName" HeaderText="银行名称" />
    <asp:BoundField DataField="PayMentDetail" HeaderText="账户信息" />
    <asp:TemplateField HeaderText="图片">
      <ItemTemplate><%# Eval("Url").ToString() == "" ? "无" : "<img src='.." + Eval("Url").ToString().Replace("\\", "/") + "' height='30' />" %></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="默认">
      <ItemTemplate><asp:LinkButton ID="lnkDefault" runat="server" CommandName="IsDefault" CommandArgument='<%# Eval("PayMentID") %>'><%# Eval("IsDefault").ToString() == "1" ? "是" : "否" %></asp:LinkButton></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="显示">
      <ItemTemplate><asp:LinkButton ID="lnkDisabled" runat="server" CommandName="IsDisabled" CommandArgument='<%# Eval("PayMentID") %>'><%# Eval("IsDisabled").ToString() == "1" ? "显示" : "隐藏" %></asp:LinkButton></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="操作">
      <ItemTemplate><asp:LinkButton ID="lnkEdit" runat="server" CommandName="edit" CommandArgument='<%# Eval("PayMentID") %>'>修改</asp:LinkButton></ItemTemplate>
    </asp:TemplateField>
  </Columns>
</asp:GridView>
<table border="1" cellpadding="4" style="border-collapse:collapse;margin:20px">
  <tr><th colspan="2">修改银行账户</th></tr>
  <tr><td>银行名称：</td><td><asp:TextBox ID="txtPayMentName" runat="server" Width="300" /></td></tr>
  <tr><td>账户信息：</td><td><asp:TextBox ID="txtPayMentDetail" runat="server" TextMode="MultiLine" Rows="4" Width="300" /></td></tr>
  <tr><td>银行图片：</td><td><asp:FileUpload ID="UpPhoto" runat="server" /> (gif、jpg、png、bmp)</td></tr>
  <tr><td colspan="2" style="text-align:center"><asp:Button ID="btnEdit" runat="server" Text="修改" OnClick="btnEdit_Click" /></td></tr>
</table>
</form>
</body>
</html>
