<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="Join" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">加入我们 — <asp:Label ID="labCompany" runat="server" /></div>
<h3 style="text-align:center"><asp:Label ID="JoinTitle" runat="server" /></h3>
<div style="text-align:center">发布时间：<asp:Label ID="labTime" runat="server" /></div>
<div><asp:Label ID="JoinBody" runat="server" /></div>
</asp:Content>
