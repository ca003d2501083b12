<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="Notice" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title"><asp:Label ID="labName" runat="server" /></div>
<h3 style="text-align:center"><asp:Label ID="labNoticeTitle" runat="server" /></h3>
<div style="text-align:center">发布时间：<asp:Label ID="labDate" runat="server" /></div>
<div><asp:Label ID="labNotice" runat="server" /></div>
</asp:Content>
