<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_Admin_Left" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>管理菜单</title>
<style>body{font-size:12px;background:#eaf2fb} dt{margin-top:8px;font-weight:bold;color:#15428b} dd{margin:2px 0 0 10px} a{color:#000;text-decoration:none}</style>
</head>
<body>
<form id="form1" runat="server">
<div>管理员：<asp:Label ID="xname" runat="server" /><br />管理组：<asp:Label ID="xclass" runat="server" /><br />新留言：<asp:Label ID="xmassage" runat="server" /></div>
<dl>
  <dt>系统管理</dt>
  <dd><a href="Admin_main.aspx" target="right">管理首页</a></dd>
  <dd><a href="AddAdmin.aspx" target="right">添加管理员</a></dd>
  <dd><a href="adminmian.aspx" target="right">管理员列表</a></dd>
  <dd><a href="AdminZuAdd.aspx" target="right">添加管理组</a></dd>
  <dd><a href="AdminZu.aspx" target="right">管理组列表</a></dd>
  <dd><a href="admin_wz.aspx" target="right">网站管理</a></dd>
  <dd><a href="SpaceSizeN.aspx" target="right">空间占用</a></dd>
  <dt>信息管理</dt>
  <dd><a href="AddNoticeX.aspx" target="right">发布公告</a></dd>
  <dd><a href="NoticeManageX.aspx" target="right">公告管理</a></dd>
  <dd><a href="AddMoveMentX.aspx" target="right">发布工作动态</a></dd>
  <dd><a href="hydt.aspx" target="right">工作动态管理</a></dd>
  <dd><a href="AddHelp.aspx" target="right">添加帮助</a></dd>
  <dd><a href="cjwt.aspx" target="right">帮助管理</a></dd>
  <dd><a href="AddGameX.aspx" target="right">添加游戏</a></dd>
  <dd><a href="ml.aspx" target="right">游戏管理</a></dd>
  <dd><a href="game.aspx" target="right">游戏关注统计</a></dd>
  <dt>网站设置</dt>
  <dd><a href="AddAgree.aspx" target="right">用户协议</a></dd>
  <dd><a href="GameOrderX.aspx" target="right">代练协议</a></dd>
  <dd><a href="Addgg.aspx" target="right">广告服务</a></dd>
  <dd><a href="dlbjm_LogN.aspx" target="right">加盟注册条款</a></dd>
  <dd><a href="dlbjm_indexN.aspx" target="right">加盟条款</a></dd>
  <dd><a href="dlbjm_FonN.aspx" target="right">联系电话</a></dd>
  <dd><a href="AddGuang.aspx" target="right">广告管理</a></dd>
  <dd><a href="OnLineManageX.aspx" target="right">客服管理</a></dd>
  <dd><a href="PayMentManage.aspx" target="right">汇款方式</a></dd>
  <dd><a href="OnLinePayManage.aspx" target="right">在线支付设置</a></dd>
  <dd><a href="mb.aspx" target="right">皮肤管理</a></dd>
  <dd><a href="dr.aspx" target="right">添加皮肤</a></dd>
  <dt>订单管理</dt>
  <dd><a href="dd.aspx" target="right">代练订单</a></dd>
  <dd><a href="MessageOrder.aspx" target="right">客户拍单</a></dd>
  <dd><a href="dldd.aspx" target="right">担保订单</a></dd>
  <dd><a href="wanPay.aspx" target="right">汇款管理</a></dd>
  <dd><a href="Online.aspx" target="right">在线支付记录</a></dd>
  <dd><a href="dlhk.aspx" target="right">工作室汇款</a></dd>
  <dt>工作室管理</dt>
  <dd><a href="dlb.aspx" target="right">代练工作室</a></dd>
  <dd><a href="ly.aspx" target="right">站内留言</a></dd>
  <dd><a href="wzlz.aspx" target="right">网站留言板</a></dd>
  <dt><a href="LoginOut.aspx" target="_top">退出登录</a></dt>
</dl>
</form>
</body>
</html>
