<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="RegisterAgree" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title"><asp:Label ID="labCompany" runat="server" />代练工作室注册条款</div>
<div><asp:Label ID="labServerAgree" runat="server" /></div>
<div>请仔细阅读以上条款。同意后即可注册成为<asp:Label ID="labCompanyName1" runat="server" />的代练工作室。</div>
<div style="text-align:center"><a href="Register.aspx">同意并注册</a> <a href="Default.aspx">不同意</a></div>
</asp:Content>
