<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="GameOrder" %>
<asp:Content ID="Content1" ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">下单须知</div>
<div><asp:Label ID="labGameOrder" runat="server" /></div>
<div style="text-align:center"><a href="Order.aspx">我要下单</a></div>
</asp:Content>
