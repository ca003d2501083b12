<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_adminmian" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>管理员列表</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<h3>管理员列表 <a href="AddAdmin.aspx">添加管理员</a></h3>
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="15" PagerSettings-Visible="false"
  OnRowCommand="GridView1_RowCommand" OnRowDataBound="GridView1_RowDataBound" Width="100%">
  <Columns>
    <asp:TemplateField HeaderText="选择"><ItemTemplate><asp:CheckBox ID="xuanze" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:BoundField DataField="UserName" HeaderText="管理员" />
    <asp:BoundField DataField="RoleName" HeaderText="管理组" />
    <asp:BoundField DataField="LoginTimes" HeaderText="登录次数" />
    <asp:TemplateField HeaderText="操作"><ItemTemplate>
      <a href='AddAdmin.aspx?UserID=<%# Eval("UserID") %>'>修改</a>
      <asp:LinkButton ID="Delet" runat="server" CommandName="Delet" CommandArgument='<%# Eval("UserID") %>'>删除</asp:LinkButton>
    </ItemTemplate></asp:TemplateField>
  </Columns>
</asp:GridView>
<asp:Button ID="BatchDele" runat="server" Text="删除选中" OnClick="BatchDele_Click" OnClientClick="return confirm('删除后数据将不能恢复，您确定删除吗？')" />
<div>
  <asp:Label ID="SumPage" runat="server" />
  <asp:LinkButton ID="FistPage" runat="server" OnClick="FistPage_Click">首页</asp:LinkButton>
  <asp:LinkButton ID="PrevPage" runat="server" OnClick="PrevPage_Click">上一页</asp:LinkButton>
  <asp:LinkButton ID="NextPage" runat="server" OnClick="NextPage_Click">下一页</asp:LinkButton>
  <asp:LinkButton ID="LastPage" runat="server" OnClick="LastPage_Click">尾页</asp:LinkButton>
  <asp:Label ID="FenList" runat="server" />
  <asp:TextBox ID="FreePage" runat="server" Width="30" />
  <asp:Button ID="GoToPage" runat="server" Text="GO" OnClick="GoToPage_Click" EnableViewState="false" />
</div>
</form>
</body>
</html>
