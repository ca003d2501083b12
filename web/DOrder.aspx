<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="DOrder" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">代练协议</div>
<div><asp:Label ID="labAgree" runat="server" /></div>
</asp:Content>
