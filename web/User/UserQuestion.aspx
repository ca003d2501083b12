<%@ Page Language="C#" AutoEventWireup="false" Inherits="User_UserQuestion" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>常见问题</title>
<link href="../App_Themes/Win/StyleSheet.css" rel="stylesheet" type="text/css" /></head>
<body>
<form id="form1" runat="server">
<div><b>代练吧常见问题</b></div>
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="false" AllowPaging="true" PageSize="10" ShowHeader="false" Width="98%" EmptyDataText="暂无帮助">
  <PagerSettings Visible="false" />
  <Columns>
    <asp:TemplateField>
      <ItemTemplate>
        <div><b><asp:Label ID="title" runat="server" /></b></div>
        <div><asp:Label ID="xbody" runat="server" /></div>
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
