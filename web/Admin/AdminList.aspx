<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_AdminList" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>管理员</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<asp:SqlDataSource ID="sdsAdmin" runat="server" ConnectionString="<%$ ConnectionStrings:SQLCONNECTIONSTRING %>"
  SelectCommand="select UserName,RoleName from wan_Admin,wan_Role where wan_Admin.RoleID=wan_Role.RoleID and wan_Admin.UserID=@ID">
  <SelectParameters><asp:QueryStringParameter Name="ID" QueryStringField="ID" Type="Int32" /></SelectParameters>
</asp:SqlDataSource>
<asp:DetailsView ID="dvAdmin" runat="server" DataSourceID="sdsAdmin" AutoGenerateRows="false" EmptyDataText="查无此人">
  <Fields>
    <asp:BoundField DataField="UserName" HeaderText="管理员" />
    <asp:BoundField DataField="RoleName" HeaderText="管理组" />
  </Fields>
</asp:DetailsView>
</form>
</body>
</html>
