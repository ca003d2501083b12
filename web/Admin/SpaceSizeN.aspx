<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_SpaceSizeN" %>
<!DOCTYPE html>
<html>
<head><title>空间占用</title></head>
<body style="font-size:12px">
<% long size = GetFilesSize(Server.MapPath("~/")); %>
<table border="1" cellpadding="4" style="border-collapse:collapse;margin:20px">
  <tr><th colspan="2">网站空间占用</th></tr>
  <tr><td>网站占用空间：</td><td><%= (size / 1024.0 / 1024.0).ToString("0.00") %> MB（<%= size %> 字节）</td></tr>
</table>
</body>
</html>
