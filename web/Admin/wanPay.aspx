<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_wanPay" %>
<%@ Register Src="~/datex.ascx" TagName="datex" TagPrefix="uc1" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>汇款管理</title>
<script type="text/javascript">
function slcNo_click() {
  var boxes = document.getElementsByName("checkboxname");
  for (var i = 0; i < boxes.length; i++) { if (boxes[i].checked) return confirm("你确定要删除所选订单的汇款记录吗？"); }
  alert("请先选择订单！");
  return false;
}
</script>
</head>
<body style="font-size:12px">
<form id="form1" runat="server">
<div style="margin:6px 0">
  <asp:LinkButton ID="btnBank" runat="server" OnClick="btnBank_Click">汇款记录</asp:LinkButton> |
  <asp:LinkButton ID="btnOnline" runat="server" OnClick="btnOnline_Click">在线支付记录</asp:LinkButton> |
  <asp:LinkButton ID="btnOrder" runat="server" OnClick="btnOrder_Click">未确认汇款</asp:LinkButton> |
  <asp:LinkButton ID="btnNoOrder" runat="server" OnClick="btnNoOrder_Click">未完成订单</asp:LinkButton>
</div>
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
  汇款日期：<uc1:datex ID="datex1" runat="server" />
  <asp:Button ID="btnPayTime" runat="server" Text="查询" OnClick="btnPayTime_Click" />
</div>
<asp:GridView ID="grvOrder" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="15" Width="100%" CellPadding="3"
  OnRowCommand="grvOrder_RowCommand" OnRowDataBound="grvOrder_RowDataBound" OnRowDeleting="grvOrder_RowDeleting">
  <PagerSettings Visible="False" />
  <HeaderStyle BackColor="#449AE8" ForeColor="White" />
  <Columns>
    <asp:TemplateField HeaderText="选择"><ItemTemplate><input type="checkbox" name="checkboxname" value='<%# Eval("BusinessID") %>' /></ItemTemplate></asp:TemplateField>
    <asp:HyperLinkField DataTextField="BusinessID" DataNavigateUrlFields="BusinessID" DataNavigateUrlFormatString="wanPay.aspx?id={0}" HeaderText="订单编号" />
    <asp:TemplateField HeaderText="订单进度"><ItemTemplate><%# State(Convert.ToInt32(Eval("BusinessID"))) %></ItemTemplate></asp:TemplateField>
    <asp:BoundField DataField="PayName" HeaderText="汇款人" />
    <asp:BoundField DataField="BankName" HeaderText="汇款方式" />
    <asp:BoundField DataField="Money" HeaderText="金额" DataFormatString="{0:0.00}" />
    <asp:BoundField DataField="PayTime" HeaderText="汇款日期" DataFormatString="{0:yyyy-MM-dd}" />
    <asp:BoundField DataField="UserName" HeaderText="审核人" />
    <asp:TemplateField HeaderText="汇款状态"><ItemTemplate>
      <asp:LinkButton ID="payBack" runat="server" CommandName="payBack" CommandArgument='<%# Eval("PayID") %>' ToolTip="点击更改确认状态"><%# Eval("State").ToString() == "1" ? "已确认" : "<span style='color:#FF0000'>未确认</span>" %></asp:LinkButton>
    </ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="操作"><ItemTemplate>
      <asp:LinkButton ID="deleteBtn" runat="server" CommandName="delete" CommandArgument='<%# Eval("BusinessID") %>'>删除</asp:LinkButton>
    </ItemTemplate></asp:TemplateField>
  </Columns>
  <EmptyDataTemplate>没有汇款记录</EmptyDataTemplate>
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
<div style="margin:6px 0">所选订单的汇款记录：<asp:Button ID="btnDelete" runat="server" Text="删除" OnClick="btnDelete_Click" /></div>
<table border="1" cellpadding="3" style="border-collapse:collapse">
  <tr><th colspan="2">添加汇款记录</th></tr>
  <tr><td>订单编号：</td><td><asp:TextBox ID="txtBusiness" runat="server" /></td></tr>
  <tr><td>汇款方式：</td><td><asp:DropDownList ID="ddlBank" runat="server" /></td></tr>
  <tr><td>汇款人：</td><td><asp:TextBox ID="txtPayName" runat="server" /></td></tr>
  <tr><td>金额：</td><td><asp:TextBox ID="txtMoney" runat="server" /></td></tr>
  <tr><td>汇款日期：</td><td><asp:TextBox ID="txtPayTime" runat="server" />
    <asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="txtPayTime" ValidationGroup="add"
      ValidationExpression="^\d{4}-\d{1,2}-\d{1,2}$" ErrorMessage="日期格式如 2008-08-08" Display="Dynamic" /></td></tr>
  <tr><td colspan="2" style="text-align:center"><asp:Button ID="Button4" runat="server" Text="添加" ValidationGroup="add" OnClick="Button4_Click" /></td></tr>
</table>
</form>
</body>
</html>
