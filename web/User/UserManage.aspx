<%@ Page Language="C#" AutoEventWireup="false" Inherits="User_UserManage" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>站内信息</title>
<link href="../App_Themes/Win/StyleSheet.css" rel="stylesheet" type="text/css" /></head>
<body>
<form id="form1" runat="server">
<div><b>站内信息</b>　<asp:LinkButton ID="send" runat="server" Text="已发送信息" />　<asp:LinkButton ID="shou" runat="server" Text="已收到信息" />　<a href="UserManageSend.aspx">发送信息</a></div>
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" Width="98%" EmptyDataText="没有信息">
  <PagerSettings Visible="false" />
  <Columns>
    <asp:TemplateField HeaderText="状态">
      <ItemTemplate><asp:Image ID="Reader" runat="server" /></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="标题">
      <ItemTemplate><a href='UserManageShow.aspx?id=<%# Eval("LeaveID") %>'><%# HttpUtility.HtmlEncode(Eval("LeaveTitle")) %></a></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="发件人">
      <ItemTemplate><asp:Literal ID="fajianren" runat="server" /></ItemTemplate>
    </asp:TemplateField>
    <asp:BoundField DataField="LeaveTime" HeaderText="时间" />
    <asp:TemplateField HeaderText="回复">
      <ItemTemplate><asp:Label ID="ReManager" runat="server" /></ItemTemplate>
    </asp:TemplateField>
    <asp:TemplateField HeaderText="操作">
      <ItemTemplate>
        <asp:LinkButton ID="S_Delete" runat="server" CommandName="S_Delete" CommandArgument='<%# Eval("LeaveID") %>' Text="删除" OnClientClick="return confirm('确定删除这条信息吗？');" />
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
</form>
</body>
</html>
