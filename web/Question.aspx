<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="Question" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">帮助中心</div>
<h3 style="text-align:center"><asp:Label ID="labHelpTitle" runat="server" /></h3>
<div style="text-align:center">发布时间：<asp:Label ID="labDate" runat="server" /></div>
<div><asp:Label ID="labHelpBody" runat="server" /></div>
<div><a href="AllQuestion.aspx">更多帮助</a></div>
</asp:Content>
