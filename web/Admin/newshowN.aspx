<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_newshowN" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>代练吧资料</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<asp:Repeater ID="Repeater1" runat="server" OnItemDataBound="Repeater1_ItemDataBound">
  <ItemTemplate>
    <table border="1" cellpadding="4" style="border-collapse:collapse;margin:10px">
      <tr><th colspan="2">代练吧资料</th></tr>
      <tr><td>用户名：</td><td><%# Eval("UserName") %></td></tr>
      <tr><td>代练吧编号：</td><td><%# Eval("PracticeID") %></td></tr>
      <tr><td>代练吧名称：</td><td><%# Eval("PracticeName") %></td></tr>
      <tr><td>所在地区：</td><td><%# Eval("AddressName") %></td></tr>
      <tr><td>负责人：</td><td><%# Eval("PracticeRealName") %></td></tr>
      <tr><td>QQ：</td><td><%# Eval("PracticeQQ") %></td></tr>
      <tr><td>电话：</td><td><%# Eval("PracticePhone") %></td></tr>
      <tr><td>手机：</td><td><%# Eval("PracticeMobile") %></td></tr>
      <tr><td>E-mail：</td><td><%# Eval("PracticeEmail") %></td></tr>
      <tr><td>开户银行：</td><td><%# Eval("BankName") %></td></tr>
      <tr><td>银行账号：</td><td><%# Eval("PracticeBCardID") %></td></tr>
      <tr><td>注册时间：</td><td><%# Eval("CreateTime") %></td></tr>
      <tr><td>状态：</td><td><%# Eval("State").ToString() == "1" ? "已审核" : Eval("State").ToString() == "2" ? "已锁定" : "待审核" %></td></tr>
      <tr><td>代练游戏：</td><td>
        <asp:DataList ID="GameName" runat="server" RepeatColumns="5" RepeatDirection="Horizontal">
          <ItemTemplate><%# Eval("GameName") %></ItemTemplate>
        </asp:DataList>
      </td></tr>
    </table>
  </ItemTemplate>
</asp:Repeater>
<a href="dlb.aspx">返回代练吧列表</a>
</form>
</body>
</html>
