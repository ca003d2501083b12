<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="MoveMent" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">工作动态</div>
<h3 style="text-align:center"><asp:Label ID="labMoveMentTitle" runat="server" /></h3>
<div style="text-align:center">发布时间：<asp:Label ID="labDate" runat="server" /></div>
<div><asp:Label ID="labMoveMentBody" runat="server" /></div>
<div><a href="AllMoveMent.aspx">更多工作动态</a></div>
</asp:Content>
