<%@ Control Language="C#" AutoEventWireup="true" Inherits="datex" %>
<input type="date" id="<%= hidd.ClientID %>_pick" value="<%= HttpUtility.HtmlAttributeEncode(hidd.Value) %>" onchange="if (this.value) document.getElementById('<%= hidd.ClientID %>').value = this.value;" />
<asp:HiddenField ID="hidd" runat="server" />
