<%@ Control Language="C#" AutoEventWireup="true" Inherits="UserLogin" %>
<div class="login">
<div class="title">工作室登录</div>
<asp:Panel ID="pnlLogin" runat="server">
  用户名：<asp:TextBox ID="txtUserName" runat="server" Width="100" /><br />
  密&nbsp;&nbsp;码：<asp:TextBox ID="txtPassword" runat="server" TextMode="Password" Width="100" /><br />
  <asp:Button ID="btnLogin" runat="server" Text="登录" OnClick="btnLogin_Click" />
  <a href="Register.aspx">注册</a>
</asp:Panel>
<asp:Panel ID="pnlUser" runat="server">
  欢迎您，<asp:Label ID="labUserName" runat="server" /><br />
  <a href="User/User_index.aspx">进入用户中心</a>
</asp:Panel>
</div>
