<%@ Page Language="C#" AutoEventWireup="false" Inherits="User_User_index" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>代练吧用户中心</title>
<link href="../App_Themes/Win/StyleSheet.css" rel="stylesheet" type="text/css" /></head>
<body>
<form id="form1" runat="server">
<table style="width:100%;height:600px" cellpadding="0" cellspacing="0">
  <tr>
    <td style="width:160px;vertical-align:top;border-right:1px solid #99bbe8;padding:8px">
      <b>用户中心</b>
      <ul style="list-style:none;padding:0;line-height:24px">
        <li><a href="UserSite.aspx" target="main">用户中心首页</a></li>
        <li><a href="UserEdit.aspx" target="main">修改资料</a></li>
        <li><a href="Announcement.aspx" target="main">我的公告</a></li>
        <li><a href="AnnouncementAdd.aspx" target="main">发布公告</a></li>
        <li><a href="UserBills.aspx" target="main">我的账单</a></li>
        <li><a href="UserManage.aspx" target="main">站内信息</a></li>
        <li><a href="UserManageSend.aspx" target="main">发送信息</a></li>
        <li><a href="GameDataSum.aspx" target="main">游戏统计</a></li>
        <li><a href="UserQuestion.aspx" target="main">常见问题</a></li>
        <li><a href="../Default.aspx" target="_top">返回首页</a></li>
        <li><asp:LinkButton ID="out" runat="server" Text="退出登录" /></li>
      </ul>
    </td>
    <td style="vertical-align:top">
      <iframe name="main" src="UserSite.aspx" style="width:100%;height:600px;border:0"></iframe>
    </td>
  </tr>
</table>
</form>
</body>
</html>
