<%@ Page Language="C#" AutoEventWireup="false" Inherits="User_UserBills" %>
<%@ Register Src="~/datex.ascx" TagName="datex" TagPrefix="uc1" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>我的账单</title>
<link href="../App_Themes/Win/StyleSheet.css" rel="stylesheet" type="text/css" /></head>
<body>
<form id="form1" runat="server">
<div><b>本站汇款记录</b></div>
<div>
  订单号：<asp:TextBox ID="ddno" runat="server" Width="80" /> <asp:Button ID="Button2" runat="server" Text="按订单号查询" />
  汇款日期：<uc1:datex ID="Datex1" runat="server" /> <asp:Button ID="Button1" runat="server" Text="按日期查询" />
  <asp:Button ID="list_all" runat="server" Text="显示全部" />
</div>
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" Width="98%" EmptyDataText="没有汇款记录">
  <PagerSettings Visible="false" />
  <Columns>
    <asp:BoundField DataField="PayID" HeaderText="编号" />
    <asp:BoundField DataField="BusinessID" HeaderText="订单号" />
    <asp:BoundField DataField="BankName" HeaderText="汇款银行" />
    <asp:BoundField DataField="Money" HeaderText="金额" DataFormatString="{0:0.00}" />
    <asp:BoundField DataField="PayName" HeaderText="汇款人" />
    <asp:BoundField DataField="PayTime" HeaderText="汇款时间" />
    <asp:TemplateField HeaderText="操作">
      <ItemTemplate>
        <asp:LinkButton ID="DataDelete" runat="server" CommandName="DataDelete" CommandArgument='<%# Eval("PayID") %>' Text="删除" OnClientClick="return confirm('确定删除这条记录吗？');" />
      </ItemTemplate>
    </asp:TemplateField>
  </Columns>
</asp:GridView>
<div>
  <asp:LinkButton ID="pagexx" runat="server" />
  <asp:LinkButton ID="P_fist" runat="server" Text="首页" />
  <asp:LinkButton ID="P_shang" runat="server" Text="上一页" />
  <asp:LinkButton ID="P_xia" runat="server" Text="下一页" />
  <asp:LinkButton ID="P_wei" runat="server" Text="尾页" />
  转到第<asp:TextBox ID="TOGO_text" runat="server" Width="30" />页 <asp:Button ID="TOGO" runat="server" Text="GO" />
</div>
<table style="margin-top:10px;border:1px solid #99bbe8;padding:6px">
  <tr><th colspan="2">当前使用的收款帐号</th></tr>
  <tr><td>收款银行：</td><td><asp:DropDownList ID="DropDownList1" runat="server" /></td></tr>
  <tr><td>银行卡号：</td><td><asp:TextBox ID="CardID" runat="server" Width="200" /></td></tr>
  <tr><td>开户姓名：</td><td><asp:TextBox ID="CardName" runat="server" ReadOnly="true" /></td></tr>
  <tr><td colspan="2" style="text-align:center"><asp:Button ID="Button3" runat="server" Text="修改收款帐号" /></td></tr>
</table>
</form>
</body>
</html>
