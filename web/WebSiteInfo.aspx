<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="WebSiteInfo" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">网站简介</div>
<div><asp:Label ID="labWeb" runat="server" /></div>
<div>联系电话：<asp:Label ID="labPhone" runat="server" /></div>
</asp:Content>
