<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_dlhk" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>工作室汇款</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<div style="margin:6px 0">
  <b>代练吧汇款记录</b>　<a href="dlhk.aspx">全部汇款</a>
  　查询：<asp:DropDownList ID="XChoose" runat="server">
    <asp:ListItem Value="1">代练吧编号</asp:ListItem>
    <asp:ListItem Value="2">代练吧名称</asp:ListItem>
    <asp:ListItem Value="3">订单编号</asp:ListItem>
  </asp:DropDownList>
  <asp:TextBox ID="GuanJianZi" runat="server" Width="120" />
  <asp:Button ID="ChaXun" runat="server" Text="查询" OnClick="ChaXun_Click" />
</div>
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="15"
  Width="100%" CellPadding="3" OnRowCommand="GridView1_RowCommand">
  <PagerSettings Visible="False" />
  <HeaderStyle BackColor="#449AE8" ForeColor="White" />
  <Columns>
    <asp:TemplateField HeaderText="选择"><ItemTemplate><asp:CheckBox ID="xuanze" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:BoundField DataField="PayID" HeaderText="编号" />
    <asp:TemplateField HeaderText="订单编号"><ItemTemplate><a href='dlddshowN.aspx?BusinessID=<%# Eval("BusinessID") %>'><%# Eval("BusinessID") %></a></ItemTemplate></asp:TemplateField>
    <asp:BoundField DataField="PayToName" HeaderText="收款代练吧" />
    <asp:BoundField DataField="BankName" HeaderText="转款方式" />
    <asp:BoundField DataField="Money" HeaderText="金额" DataFormatString="{0:0.00}" />
    <asp:BoundField DataField="PayName" HeaderText="经办人" />
    <asp:BoundField DataField="PayTime" HeaderText="汇款日期" DataFormatString="{0:yyyy-MM-dd}" />
    <asp:TemplateField HeaderText="操作"><ItemTemplate>
      <asp:LinkButton ID="Delet" runat="server" CommandName="Delet" CommandArgument='<%# Eval("PayID") %>' OnClientClick="return confirm('确定删除此汇款记录？');">删除</asp:LinkButton>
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
<div style="margin:6px 0">所选汇款记录：<asp:Button ID="BatchDele" runat="server" Text="删除" OnClick="BatchDele_Click" OnClientClick="return confirm('确定删除所选汇款记录？');" /></div>
</form>
</body>
</html>
