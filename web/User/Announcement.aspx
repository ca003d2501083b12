<%@ Page Language="C#" AutoEventWireup="false" Inherits="User_Announcement" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>我的公告</title>
<link href="../App_Themes/Win/StyleSheet.css" rel="stylesheet" type="text/css" /></head>
<body>
<form id="form1" runat="server">
<div><b>我的公告</b>　<a href="AnnouncementAdd.aspx">发布公告</a></div>
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" Width="98%" EmptyDataText="您还没有发布公告">
  <PagerSettings Visible="false" />
  <Columns>
    <asp:BoundField DataField="NoticeTitle" HeaderText="公告标题" />
    <asp:BoundField DataField="NoticeTime" HeaderText="发布时间" />
    <asp:TemplateField HeaderText="操作">
      <ItemTemplate>
        <asp:LinkButton ID="S_Edit" runat="server" CommandName="S_Edit" CommandArgument='<%# Eval("NoticeID") %>' Text="修改" />
        <asp:LinkButton ID="S_Delete" runat="server" CommandName="S_Delete" CommandArgument='<%# Eval("NoticeID") %>' Text="删除" OnClientClick="return confirm('确定删除这条公告吗？');" />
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
