<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_dlddshowN" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>担保单详细信息</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<asp:Repeater ID="Repeater1" runat="server" OnItemDataBound="Repeater1_ItemDataBound">
  <ItemTemplate>
  <table border="1" cellpadding="3" style="border-collapse:collapse">
    <tr><th colspan="4">担保单详细信息</th></tr>
    <tr><td>游戏名称：</td><td><%# Eval("GameName") %></td><td>游戏账号：</td><td><%# Eval("BGameID") %></td></tr>
    <tr><td>游戏描述：</td><td colspan="3"><%# Eval("GameMessage") %></td></tr>
    <tr><td>代练任务：</td><td><%# Eval("GameTask") %></td><td>延时(天)：</td><td><%# Eval("DelayTime") %></td></tr>
    <tr><td>开始时间：</td><td><%# Eval("GameStart") %></td><td>代练方式：</td><td><%# Eval("ModeTime") %></td></tr>
    <tr><td>剩余时间：</td><td><asp:Literal ID="UnderTime" runat="server" /></td><td>进度：</td><td><asp:Literal ID="JinDuState" runat="server" /></td></tr>
    <tr><td>结算：</td><td><asp:Literal ID="JieSuanState" runat="server" /></td><td>下单时间：</td><td><%# Eval("CreateTime") %></td></tr>
    <tr><td>QQ：</td><td><%# Eval("QQ") %></td><td>电话：</td><td><%# Eval("Phone") %></td></tr>
    <tr><td>手机：</td><td><%# Eval("Mobile") %></td><td>代练吧：</td><td><a href='newshowddN.aspx?PracticeID=<%# Eval("PracticeID") %>'><%# Eval("PracticeName") %></a></td></tr>
    <tr><td>赏金：</td><td><%# Eval("Pay") %></td><td>点卡：</td><td><%# Eval("Card") %></td></tr>
    <tr><td>审核人：</td><td colspan="3"><%# Eval("UserName") %></td></tr>
    <tr><td>代练协议：</td><td colspan="3"><%# Eval("Agreemet") %></td></tr>
  </table>
  </ItemTemplate>
</asp:Repeater>
<p><a href="javascript:history.back();">返回</a></p>
</form>
</body>
</html>
