<%@ Page Language="C#" AutoEventWireup="true" Inherits="_Default" %>
<!DOCTYPE html>
<html>
<head runat="server" id="mycss"></head>
<body>
<form id="form1" runat="server">
<div id="top">
  <asp:Image ID="img" runat="server" AlternateText="logo" />
  客服电话：<asp:Label ID="labPhone" runat="server" />
</div>
<div id="menu">
  <a href="Default.aspx">首页</a> |
  <a href="GameSearch.aspx">代练进度查询</a> |
  <a href="DLSearch.aspx">代练工作室搜索</a> |
  <a href="AllMySearch.aspx">拍单</a> |
  <a href="AllNotice.aspx">网站公告</a> |
  <a href="AllMoveMent.aspx">工作动态</a> |
  <a href="AllQuestion.aspx">帮助中心</a> |
  <a href="LeaveWord.aspx">留言板</a> |
  <a href="Register.aspx">工作室注册</a> |
  <a href="Order.aspx">我要下单</a> |
  <a href="PayMoney.aspx">充值汇款</a> |
  <a href="CustomCenter.aspx">客服中心</a> |
  <a href="Relationship.aspx">联系我们</a> |
  <a href="WebSiteInfo.aspx">网站简介</a>
</div>
<table width="100%" cellspacing="0" cellpadding="4">
<tr>
<td id="left" valign="top" width="200">
  <div class="title">游戏列表</div>
  <asp:DataList ID="dlGame" runat="server">
    <ItemTemplate><a href='DLSearch.aspx?ID=<%# Eval("GameID") %>&amp;name=<%# Server.UrlEncode(Eval("GameName").ToString()) %>'><%# Eval("GameName") %></a></ItemTemplate>
  </asp:DataList>
  <div class="title">订单查询</div>
  <asp:DropDownList ID="ddlSearch" runat="server">
    <asp:ListItem Value="0">查询类型</asp:ListItem>
    <asp:ListItem Value="1">订单号</asp:ListItem>
    <asp:ListItem Value="2">QQ号码</asp:ListItem>
  </asp:DropDownList>
  <asp:TextBox ID="txtSearchOrder" runat="server" Width="100" />
  <asp:LinkButton ID="lbSearch" runat="server" Text="查询" OnClick="lbSearch_Click" />
  <div class="title">客服QQ</div>
  <asp:DataList ID="dlQQ" runat="server">
    <ItemTemplate><%# Eval("RealName") %>：<a href='tencent://message/?uin=<%# Eval("CustomQQ") %>'><%# Eval("CustomQQ") %></a></ItemTemplate>
  </asp:DataList>
  <div class="title">加入我们</div>
  <asp:DataList ID="dlJoin" runat="server">
    <ItemTemplate><a href='Join.aspx?id=<%# Eval("JoinID") %>'><%# Eval("JoinTitle") %></a></ItemTemplate>
  </asp:DataList>
</td>
<td id="center" valign="top">
  <img src="Picture/01.jpg" alt="" /><br />
  <table cellspacing="0" cellpadding="3">
    <tr>
      <td id="Cell1" runat="server" class="SelectedTopBorder"><asp:LinkButton ID="LBView1" runat="server" Text="最新订单" OnClick="LBView1_Click" /></td>
      <td id="Cell2" runat="server" class="TopBorder"><asp:LinkButton ID="LBView2" runat="server" Text="客户需求" OnClick="LBView2_Click" /></td>
      <td id="Cell3" runat="server" class="TopBorder"><asp:LinkButton ID="LBView3" runat="server" Text="发布需求" OnClick="LBView3_Click" /></td>
    </tr>
  </table>
  <asp:MultiView ID="MultiView1" runat="server" ActiveViewIndex="0">
    <asp:View ID="View1" runat="server">
      <asp:GridView ID="grdOrder" runat="server" AutoGenerateColumns="false" Width="100%" OnRowDataBound="grdOrder_RowDataBound">
        <Columns>
          <asp:BoundField DataField="BusinessID" HeaderText="订单号" />
          <asp:BoundField DataField="GameName" HeaderText="游戏" />
          <asp:TemplateField HeaderText="代练任务">
            <ItemTemplate><a href='Details.aspx?ID=<%# Eval("BusinessID") %>'><%# Eval("GameTask") %></a></ItemTemplate>
          </asp:TemplateField>
          <asp:BoundField DataField="PracticeName" HeaderText="工作室" />
          <asp:TemplateField HeaderText="下单时间">
            <ItemTemplate><asp:Literal ID="litTime" runat="server" Text='<%# Eval("CreateTime", "{0:yyyy-MM-dd}") %>' /></ItemTemplate>
          </asp:TemplateField>
          <asp:TemplateField HeaderText="状态">
            <ItemTemplate><asp:Literal ID="litState" runat="server" /></ItemTemplate>
          </asp:TemplateField>
        </Columns>
      </asp:GridView>
    </asp:View>
    <asp:View ID="View2" runat="server">
      <asp:GridView ID="grvSearch" runat="server" AutoGenerateColumns="false" Width="100%" OnRowDataBound="grvSearch_RowDataBound">
        <Columns>
          <asp:BoundField DataField="GameName" HeaderText="游戏" />
          <asp:BoundField DataField="MessageLine" HeaderText="线路" />
          <asp:TemplateField HeaderText="要求">
            <ItemTemplate><a href='SearchGame.aspx?ID=<%# Eval("MessageID") %>'><%# PartSubString(Eval("MessageOrder").ToString()) %></a> <%# Date((DateTime)Eval("MessageTime")) %></ItemTemplate>
          </asp:TemplateField>
          <asp:BoundField DataField="MessageTime" HeaderText="发布时间" DataFormatString="{0:yyyy-MM-dd}" />
        </Columns>
      </asp:GridView>
      <a href="AllMySearch.aspx">更多...</a>
    </asp:View>
    <asp:View ID="View3" runat="server">
      <table cellspacing="0" cellpadding="3">
        <tr><td>游戏类型：</td><td><asp:DropDownList ID="ddlGame" runat="server" /></td></tr>
        <tr><td>线路：</td><td><asp:DropDownList ID="ddlGameLine" runat="server">
          <asp:ListItem>电信</asp:ListItem><asp:ListItem>网通</asp:ListItem></asp:DropDownList></td></tr>
        <tr><td>QQ号：</td><td><asp:TextBox ID="txtMessageQQ" runat="server" /></td></tr>
        <tr><td>电话：</td><td><asp:TextBox ID="txtMessagePhone" runat="server" /></td></tr>
        <tr><td>要求：</td><td><asp:TextBox ID="txtMessageOrder" runat="server" TextMode="MultiLine" Rows="4" Columns="40" /></td></tr>
        <tr><td colspan="2"><asp:Button ID="btnPublish" runat="server" Text="立即发布需求" OnClick="btnPublish_Click" /></td></tr>
      </table>
    </asp:View>
  </asp:MultiView>
  <img src="Picture/02.jpg" alt="" />
</td>
<td id="right" valign="top" width="200">
  <div class="title">网站公告</div>
  <asp:DataList ID="dlNotice" runat="server">
    <ItemTemplate><a href='Notice.aspx?NoticeID=<%# Eval("NoticeID") %>' title='<%# Eval("NoticeTitle") %>'><%# PartSubString(Eval("NoticeTitle").ToString()) %></a></ItemTemplate>
  </asp:DataList>
  <div class="title">工作动态</div>
  <asp:DataList ID="dlDong" runat="server">
    <ItemTemplate><a href='MoveMent.aspx?id=<%# Eval("MoveMentID") %>' title='<%# Eval("MoveMentTitle") %>'><%# PartSubString(Eval("MoveMentTitle").ToString()) %></a></ItemTemplate>
  </asp:DataList>
  <div class="title">帮助中心</div>
  <asp:DataList ID="dlHelp" runat="server">
    <ItemTemplate><a href='Question.aspx?id=<%# Eval("HelpID") %>' title='<%# Eval("HelpTitle") %>'><%# PartSubString(Eval("HelpTitle").ToString()) %></a></ItemTemplate>
  </asp:DataList>
  <div class="title">汇款帐户</div>
  <asp:Label ID="labBankName1" runat="server" />：<asp:Label ID="labBank1" runat="server" /><br />
  <asp:Label ID="labBankName2" runat="server" />：<asp:Label ID="labBank2" runat="server" /><br />
  <asp:Label ID="labBankName3" runat="server" />：<asp:Label ID="labBank3" runat="server" />
</td>
</tr>
</table>
<div id="footer">
  <asp:Literal ID="Literal1" runat="server" />
</div>
</form>
<script type="text/javascript" src="App_Themes/a.js"></script>
</body>
</html>
