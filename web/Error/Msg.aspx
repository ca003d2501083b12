<%@ Page Language="C#" AutoEventWireup="true" Inherits="Error_Msg" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>提示信息</title></head>
<body>
<form id="form1" runat="server">
<div style="text-align:center;margin-top:80px">
  <asp:Label ID="labMsg" runat="server" />
  <br /><br />
  <asp:Literal ID="litMsg" runat="server" />
</div>
</form>
</body>
</html>
