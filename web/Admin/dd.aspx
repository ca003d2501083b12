<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_dd" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>代练订单</title>
<script type="text/javascript">
function slcNo_click() {
  var boxes = document.getElementsByName("checkboxname");
  for (var i = 0; i < boxes.length; i++) { if (boxes[i].checked) return true; }
  alert("请先选择订单！");
  return false;
}
</script>
</head>
<body style="font-size:12px">
<form id="form1" runat="server">
<asp:Panel ID="panOrder" runat="server">
  <table border="1" cellpadding="3" style="border-collapse:collapse;margin-bottom:8px">
    <tr><th colspan="4">订单详细信息 <asp:LinkButton ID="linkBtn" runat="server" OnClick="linkBtn_Click">关闭</asp:LinkButton></th></tr>
    <tr><td>游戏名称：</td><td><asp:Label ID="labGameName" runat="server" /></td><td>游戏账号：</td><td><asp:Label ID="labBGameID" runat="server" /></td></tr>
    <tr><td>游戏描述：</td><td colspan="3"><asp:Label ID="labGameMessage" runat="server" /></td></tr>
    <tr><td>代练任务：</td><td><asp:Label ID="labGameTask" runat="server" /></td><td>延时(天)：</td><td><asp:Label ID="labDelayTime" runat="server" /></td></tr>
    <tr><td>开始时间：</td><td><asp:Label ID="labGameStart" runat="server" /></td><td>代练方式：</td><td><asp:Label ID="labModeTime" runat="server" /></td></tr>
    <tr><td>QQ：</td><td><asp:Label ID="labQQ" runat="server" /></td><td>电话：</td><td><asp:Label ID="labPhone" runat="server" /></td></tr>
    <tr><td>手机：</td><td><asp:Label ID="labMobile" runat="server" /></td><td>代练吧：</td><td><asp:Label ID="labPracticeName" runat="server" />（编号 <asp:Label ID="labPracticeID" runat="server" />）</td></tr>
    <tr><td>赏金：</td><td><asp:Label ID="labPay" runat="server" /></td><td>点卡：</td><td><asp:Label ID="labCard" runat="server" /></td></tr>
    <tr><td>代练协议：</td><td colspan="3"><asp:Label ID="labAgreemet" runat="server" /></td></tr>
  </table>
</asp:Panel>
<div style="margin:6px 0">
  订单编号：<asp:TextBox ID="txtBusinessID" runat="server" Width="80" />
  <asp:Button ID="btnBusinessID" runat="server" Text="查询" OnClick="btnBusinessID_Click" />
  代练吧名称：<asp:TextBox ID="txtPracticeName" runat="server" Width="120" />
  <asp:Button ID="btnPracticeName" runat="server" Text="查询" OnClick="btnPracticeName_Click" />
  <a href="dd.aspx">全部订单</a>
</div>
<asp:GridView ID="grvOrder" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="15" Width="100%" CellPadding="3"
  OnRowCommand="grvOrder_RowCommand" OnRowDataBound="grvOrder_RowDataBound" OnRowDeleting="grvOrder_RowDeleting">
  <PagerSettings Visible="False" />
  <HeaderStyle BackColor="#449AE8" ForeColor="White" />
  <Columns>
    <asp:TemplateField HeaderText="选择"><ItemTemplate><input type="checkbox" name="checkboxname" value='<%# Eval("BusinessID") %>' /></ItemTemplate></asp:TemplateField>
    <asp:HyperLinkField DataTextField="BusinessID" DataNavigateUrlFields="BusinessID" DataNavigateUrlFormatString="dd.aspx?id={0}" HeaderText="订单编号" />
    <asp:BoundField DataField="GameName" HeaderText="游戏" />
    <asp:BoundField DataField="PracticeName" HeaderText="代练吧" />
    <asp:TemplateField HeaderText="审核"><ItemTemplate><%# Eval("ShengHe").ToString() == "1" ? "已审核" : "<span style='color:#FF0000'>未审核</span>" %></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="状态"><ItemTemplate><%# Eval("State").ToString() == "1" ? "已完成" : "未完成" %></ItemTemplate></asp:TemplateField>
    <asp:BoundField DataField="CreateTime" HeaderText="下单时间" />
    <asp:TemplateField HeaderText="操作"><ItemTemplate>
      <a href='dd.aspx?id=<%# Eval("BusinessID") %>'>查看</a>
      <asp:LinkButton ID="deleteBtn" runat="server" CommandName="delete" CommandArgument='<%# Eval("BusinessID") %>'>删除</asp:LinkButton>
    </ItemTemplate></asp:TemplateField>
  </Columns>
  <EmptyDataTemplate>没有订单</EmptyDataTemplate>
</asp:GridView>
<div style="margin:6px 0">
  <asp:Label ID="SumPage" runat="server" />
  <asp:LinkButton ID="FistPage" runat="server" OnClick="FistPage_Click">首页</asp:LinkButton>
  <asp:LinkButton ID="PrevPage" runat="server" OnClick="PrevPage_Click">上一页</asp:LinkButton>
  <asp:LinkButton ID="NextPage" runat="server" OnClick="NextPage_Click">下一页</asp:LinkButton>
  <asp:LinkButton ID="LastPage" runat="server" OnClick="LastPage_Click">尾页</asp:LinkButton>
  <asp:Label ID="FenList" runat="server" />
  <asp:TextBox ID="FreePage" runat="server" Width="30" />
  <asp:Button ID="GoToPage" runat="server" Text="GO" OnClick="GoToPage_Click" EnableViewState="false" />
</div>
<div style="margin:6px 0">
  所选订单：
  <asp:Button ID="btnUp" runat="server" Text="审核通过" OnClick="btnUp_Click" />
  <asp:Button ID="btnDown" runat="server" Text="取消审核" OnClick="btnDown_Click" />
  <asp:Button ID="btnDelete" runat="server" Text="删除" OnClick="btnDelete_Click" />
</div>
</form>
</body>
</html>
