<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="Bill" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">发票说明</div>
<div><asp:Label ID="labBill" runat="server" /></div>
</asp:Content>
