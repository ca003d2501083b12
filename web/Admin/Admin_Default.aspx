<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_Admin_Default" %>
<!DOCTYPE html>
<html>
<head><title>后台管理中心</title></head>
<frameset cols="190,*" frameborder="1">
  <frame src="Admin_Left.aspx" name="left" scrolling="auto" />
  <frame src="Admin_main.aspx" name="right" scrolling="auto" />
  <noframes><body><% shuchu(); %></body></noframes>
</frameset>
</html>
