<%@ Page Language="C#" MasterPageFile="~/DeskTop.Master" AutoEventWireup="true" Inherits="Register" ValidateRequest="false" %>
<%@ Register Assembly="CuteEditor" Namespace="CuteEditor" TagPrefix="CE" %>
<asp:Content ContentPlaceHolderID="CenterContent" runat="server">
<div class="title">代练工作室注册 — <asp:Label ID="labCompany" runat="server" /></div>
<table cellspacing="0" cellpadding="4">
  <tr><td colspan="2"><b>账号信息</b>（注册后需经管理员审核才能使用）</td></tr>
  <tr><td>用户名：</td><td><asp:TextBox ID="txtUserName" runat="server" />
    <asp:CustomValidator ID="CvUserName" runat="server" ControlToValidate="txtUserName" OnServerValidate="CvUserName_ServerValidate" ErrorMessage="该用户名已被注册" Display="Dynamic" />
    <asp:RegularExpressionValidator ID="revtxtUser" runat="server" ControlToValidate="txtUserName" ValidationExpression="\w{3,20}" ErrorMessage="用户名为3-20位字母、数字或下划线" Display="Dynamic" /></td></tr>
  <tr><td>密码：</td><td><asp:TextBox ID="txtPassword" runat="server" TextMode="Password" />（6-20位）</td></tr>
  <tr><td>确认密码：</td><td><asp:TextBox ID="txtSecond" runat="server" TextMode="Password" /></td></tr>
  <tr><td colspan="2"><b>工作室信息</b></td></tr>
  <tr><td>工作室名称：</td><td><asp:TextBox ID="txtPracticeName" runat="server" /></td></tr>
  <tr><td>所在地区：</td><td><asp:DropDownList ID="ddlAddressName" runat="server" OnSelectedIndexChanged="ddlAddressName_SelectedIndexChanged" /></td></tr>
  <tr><td>代练游戏：</td><td><asp:CheckBoxList ID="cblGame" runat="server" RepeatDirection="Horizontal" RepeatColumns="5" OnSelectedIndexChanged="cblGame_SelectedIndexChanged" /></td></tr>
  <tr><td>工作室简介：</td><td><asp:TextBox ID="txtPracticeSimple" runat="server" Width="300" /></td></tr>
  <tr><td>详细介绍：</td><td><CE:Editor ID="txtPracticeIntro" runat="server" Width="500" Height="200" /></td></tr>
  <tr><td>真实姓名：</td><td><asp:TextBox ID="txtPracticeRealName" runat="server" /></td></tr>
  <tr><td>身份证号：</td><td><asp:TextBox ID="txtPracticeCardID" runat="server" />
    <asp:RegularExpressionValidator ID="RevPracticeCardID" runat="server" ControlToValidate="txtPracticeCardID" ValidationExpression="\d{15}|\d{17}[\dXx]" ErrorMessage="身份证号码格式不正确" Display="Dynamic" /></td></tr>
  <tr><td>QQ：</td><td><asp:TextBox ID="txtPracticeQQ" runat="server" />
    <asp:RegularExpressionValidator ID="RevQQ" runat="server" ControlToValidate="txtPracticeQQ" ValidationExpression="\d{5,12}" ErrorMessage="QQ号码格式不正确" Display="Dynamic" /></td></tr>
  <tr><td>电话：</td><td><asp:TextBox ID="txtPracticePhone" runat="server" />
    <asp:RegularExpressionValidator ID="RevPracticePhone" runat="server" ControlToValidate="txtPracticePhone" ValidationExpression="\d{3,4}-?\d{7,8}" ErrorMessage="电话号码格式不正确" Display="Dynamic" /></td></tr>
  <tr><td>手机：</td><td><asp:TextBox ID="txtPracticeMobile" runat="server" />
    <asp:RegularExpressionValidator ID="RevPracticeMobile" runat="server" ControlToValidate="txtPracticeMobile" ValidationExpression="1\d{10}" ErrorMessage="手机号码格式不正确" Display="Dynamic" /></td></tr>
  <tr><td>电子邮件：</td><td><asp:TextBox ID="txtPracticeEmail" runat="server" />
    <asp:RegularExpressionValidator ID="RegularExpressionValidator1" runat="server" ControlToValidate="txtPracticeEmail" ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" ErrorMessage="电子邮件格式不正确" Display="Dynamic" /></td></tr>
  <tr><td colspan="2"><b>收款信息</b></td></tr>
  <tr><td>开户银行：</td><td><asp:DropDownList ID="ddlBankName" runat="server" OnSelectedIndexChanged="ddlBankName_SelectedIndexChanged" /></td></tr>
  <tr><td>银行卡号：</td><td><asp:TextBox ID="txtPracticeBCardID" runat="server" />
    <asp:RegularExpressionValidator ID="RegularExpressionValidator2" runat="server" ControlToValidate="txtPracticeBCardID" ValidationExpression="\d{12,19}" ErrorMessage="银行卡号格式不正确" Display="Dynamic" /></td></tr>
  <tr><td>开户人姓名：</td><td><asp:TextBox ID="txtBUserName" runat="server" /></td></tr>
  <tr><td></td><td><asp:Button ID="btnSave" runat="server" Text="提交注册" OnClick="btnSave_Click" /> <a href="RegisterAgree.aspx">注册协议</a></td></tr>
</table>
</asp:Content>
