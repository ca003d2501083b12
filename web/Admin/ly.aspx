<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_ly" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>留言管理</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<div style="margin:6px 0">
  <b><asp:Label ID="TiShi" runat="server" /></b>　
  <asp:LinkButton ID="WeiDu" runat="server" OnClick="WeiDu_Click">未读留言</asp:LinkButton> |
  <asp:LinkButton ID="WeiHuiFu" runat="server" OnClick="WeiHuiFu_Click">未回复留言</asp:LinkButton> |
  <asp:LinkButton ID="LinkButton1" runat="server" OnClick="LinkButton1_Click">发给代练吧的留言</asp:LinkButton> |
  <a href="ly.aspx">全部留言</a>
</div>
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10"
  Width="100%" CellPadding="3" OnRowCommand="GridView1_RowCommand" OnRowDataBound="GridView1_RowDataBound">
  <PagerSettings Visible="False" />
  <HeaderStyle BackColor="#449AE8" ForeColor="White" />
  <Columns>
    <asp:TemplateField HeaderText="选择"><ItemTemplate><asp:CheckBox ID="xuanze" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="标题"><ItemTemplate><a href='lyshowN.aspx?LeaveID=<%# Eval("LeaveID") %>'><%# Eval("LeaveTitle") %></a></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="收信人"><ItemTemplate><asp:Literal ID="ToWho" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="发信人"><ItemTemplate><asp:Literal ID="WhoTo" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:BoundField DataField="LeaveTime" HeaderText="留言时间" />
    <asp:TemplateField HeaderText="已回复"><ItemTemplate><asp:Literal ID="YN" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="已阅读"><ItemTemplate><asp:Literal ID="yuedu" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="操作"><ItemTemplate><asp:LinkButton ID="Delet" runat="server" CommandName="Delet" CommandArgument='<%# Eval("LeaveID") %>' OnClientClick="return confirm('确定删除此留言？');">删除</asp:LinkButton></ItemTemplate></asp:TemplateField>
  </Columns>
  <EmptyDataTemplate>没有留言</EmptyDataTemplate>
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
<asp:Button ID="BatchDele" runat="server" Text="删除所选留言" OnClick="BatchDele_Click" OnClientClick="return confirm('确定删除所选留言？');" />
</form>
</body>
</html>
