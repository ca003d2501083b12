<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_mb" %>
<!DOCTYPE html>
<html>
<head><title>模板管理</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<asp:Literal ID="Literal1" runat="server" />
<div id="errre" style="margin:20px">
<a href="dr.aspx">添加模板</a>
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" CellPadding="4"
    OnRowCommand="GridView1_RowCommand" OnRowDataBound="GridView1_RowDataBound">
  <PagerSettings Visible="false" />
  <Columns>
    <asp:TemplateField HeaderText="预览">
      <ItemTemplate><img src='<%# Eval("StylePic") %>' width="90" alt="" /></ItemTemplate>
    </asp:TemplateField>
    <asp:BoundField DataField="StyleTitle" HeaderText="模板名称" />
    <asp:BoundField DataField="StylePath" HeaderText="模板目录" />
    <asp:TemplateField HeaderText="默认">
      <ItemTemplate><asp:Literal ID="yes" runat="server" /></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="操作">
      <ItemTemplate>
        <asp:LinkButton ID="XiTongMoRen" runat="server" CommandName="XiTongMoRen" CommandArgument='<%# Eval("StyleID") %>'>设为默认</asp:LinkButton>
        <asp:LinkButton ID="Delet" runat="server" CommandName="Delet" CommandArgument='<%# Eval("StyleID") %>'>删除</asp:LinkButton>
      </ItemTemplate>
    </asp:TemplateField>
  </Columns>
</asp:GridView>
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
