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
    <tr><td>游戏名称：</td><td><%# Server.HtmlEncode(Eval("GameName").ToString()) %></td><td>游戏账号：</td><td><%# Server.HtmlEncode(Eval("BGameID").ToString()) %></td></tr>
    <tr><td>游戏描述：</td><td colspan="3"><%# Server.HtmlEncode(Eval("GameMessage").ToString()) %></td></tr>
    <tr><td>代练任务：</td><td><%# Server.HtmlEncode(Eval("GameTask").ToString()) %></td><td>延时(天)：</td><td><%# Server.HtmlEncode(Eval("DelayTime").ToString()) %></td></tr>
    <tr><td>开始时间：</td><td><%# Server.HtmlEncode(Eval("GameStart").ToString()) %></td><td>代练方式：</td><td><%# Server.HtmlEncode(Eval("ModeTime").ToString()) %></td></tr>
    <tr><td>剩余时间：</td><td><asp:Literal ID="UnderTime" runat="server" /></td><td>进度：</td><td><asp:Literal ID="JinDuState" runat="server" /></td></tr>
    <tr><td>结算：</td><td><asp:Literal ID="JieSuanState" runat="server" /></td><td>下单时间：</td><td><%# Server.HtmlEncode(Eval("CreateTime").ToString()) %></td></tr>
    <tr><td>QQ：</td><td><%# Server.HtmlEncode(Eval("QQ").ToString()) %></td><td>电话：</td><td><%# Server.HtmlEncode(Eval("Phone").ToString()) %></td></tr>
    <tr><td>手机：</td><td><%# Server.HtmlEncode(Eval("Mobile").ToString()) %></td><td>代练吧：</td><td><a href='newshowddN.aspx?PracticeID=<%# Eval("PracticeID") %>'><%# Server.HtmlEncode(Eval("PracticeName").ToString()) %></a></td></tr>
    <tr><td>赏金：</td><td><%# Server.HtmlEncode(Eval("Pay").ToString()) %></td><td>点卡：</td><td><%# Server.HtmlEncode(Eval("Card").ToString()) %></td></tr>
    <tr><td>审核人：</td><td colspan="3"><%# Server.HtmlEncode(Eval("UserName").ToString()) %></td></tr>
    <tr><td>代练协议：</td><td colspan="3"><%# Server.HtmlEncode(Eval("Agreemet").ToString()) %></td></tr>
  </table>
  </ItemTemplate>
</asp:Repeater>
<p><a href="javascript:history.back();">返回</a></p>
</form>
</body>
</html>
