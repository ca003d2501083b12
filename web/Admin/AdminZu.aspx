<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_AdminZu" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>管理组列表</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<h3>管理组列表 <a href="AdminZuAdd.aspx">添加管理组</a></h3>
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="15" PagerSettings-Visible="false"
  OnRowCommand="GridView1_RowCommand" OnRowDataBound="GridView1_RowDataBound" Width="100%">
  <Columns>
    <asp:BoundField DataField="RoleName" HeaderText="管理组" />
    <asp:TemplateField HeaderText="人数"><ItemTemplate><asp:Literal ID="RenShu" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="操作"><ItemTemplate>
      <asp:LinkButton ID="Delet" runat="server" CommandName="Delet" CommandArgument='<%# Eval("RoleID") %>'>删除</asp:LinkButton>
    </ItemTemplate></asp:TemplateField>
  </Columns>
</asp:GridView>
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
