<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_dlb" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>代练吧管理</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<div id="Errr">
<div style="margin:6px 0">
  <b><asp:Label ID="DH" runat="server" /></b>　
  <asp:LinkButton ID="AllList" runat="server" OnClick="AllList_Click">全部代练吧</asp:LinkButton> |
  <asp:LinkButton ID="YiList" runat="server" OnClick="YiList_Click">已审核</asp:LinkButton> |
  <asp:LinkButton ID="DaiList" runat="server" OnClick="DaiList_Click">待审核</asp:LinkButton> |
  <asp:LinkButton ID="LockedList" runat="server" OnClick="LockedList_Click">已锁定</asp:LinkButton>
  　查询：<asp:DropDownList ID="XChoose" runat="server">
    <asp:ListItem Value="1">代练吧编号</asp:ListItem>
    <asp:ListItem Value="2">代练吧名称</asp:ListItem>
    <asp:ListItem Value="3">订单编号</asp:ListItem>
  </asp:DropDownList>
  <asp:TextBox ID="GuanJianZi" runat="server" Width="120" />
  <asp:Button ID="ChaXun" runat="server" Text="查询" OnClick="ChaXun_Click" />
</div>
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10"
  Width="100%" CellPadding="3" OnRowCommand="GridView1_RowCommand" OnRowDataBound="GridView1_RowDataBound">
  <PagerSettings Visible="False" />
  <HeaderStyle BackColor="#449AE8" ForeColor="White" />
  <Columns>
    <asp:TemplateField HeaderText="选择"><ItemTemplate><asp:CheckBox ID="xuanze" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:BoundField DataField="PracticeID" HeaderText="编号" />
    <asp:BoundField DataField="PracticeName" HeaderText="代练吧名称" />
    <asp:BoundField DataField="AddressName" HeaderText="地区" />
    <asp:BoundField DataField="PracticeRealName" HeaderText="负责人" />
    <asp:TemplateField HeaderText="状态"><ItemTemplate><asp:Label ID="State" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="已审订单"><ItemTemplate><asp:Literal ID="KanDan" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="操作">
      <ItemTemplate>
        <asp:LinkButton ID="KanZiLiao" runat="server" CommandName="KanZiLiao" CommandArgument='<%# Eval("UserID") %>'>查看资料</asp:LinkButton>
        <asp:LinkButton ID="Delet" runat="server" CommandName="Delet" CommandArgument='<%# Eval("UserID") %>' OnClientClick="return confirm('确定删除此代练吧？');">删除</asp:LinkButton>
      </ItemTemplate>
    </asp:TemplateField>
  </Columns>
  <EmptyDataTemplate>没有代练吧记录</EmptyDataTemplate>
</asp:GridView>
<div style="margin:6px 0">
  <asp:Label ID="SumPage" runat="server" />
  <asp:LinkButton ID="FistPage" runat="server" OnClick="FistPage_Click">首页</asp:LinkButton>
  <asp:LinkButton ID="PrevPage" runat="server" OnClick="PrevPage_Click">上一页</asp:LinkButton>
  <asp:LinkButton ID="NextPage" runat="server" OnClick="NextPage_Click">下一页</asp:LinkButton>
  <asp:LinkButton ID="LastPage" runat="server" OnClick="LastPage_Click">尾页</asp:LinkButton>
  <asp:Label ID="FenList" runat="server" />
  <asp:TextBox ID="FreePage" runat="server" Width="30" />
  <asp:Button ID="GoToPage" runat="server" Text="GO" OnClick="GoToPage_Click" EnableViewState="false" />
</div>
<div style="margin:6px 0">
  所选代练吧：
  <asp:Button ID="BatchHenHe" runat="server" Text="审核" OnClick="BatchHenHe_Click" />
  <asp:Button ID="BatchLock" runat="server" Text="锁定" OnClick="BatchLock_Click" />
  <asp:Button ID="BatchKaiLock" runat="server" Text="开锁" OnClick="BatchKaiLock_Click" />
  <asp:Button ID="BatchDele" runat="server" Text="删除" OnClick="BatchDele_Click" OnClientClick="return confirm('确定删除所选代练吧？');" />
</div>
<asp:Panel ID="quanfa" runat="server">
  <table border="1" cellpadding="3" style="border-collapse:collapse">
    <tr><th colspan="2">给所选代练吧群发信息</th></tr>
    <tr><td>标题：</td><td><asp:TextBox ID="biaoti" runat="server" Width="300" /></td></tr>
    <tr><td>内容：</td><td><asp:TextBox ID="zhengwen" runat="server" TextMode="MultiLine" Rows="5" Width="300" /></td></tr>
    <tr><td colspan="2" style="text-align:center"><asp:Button ID="Send" runat="server" Text="发送" OnClick="Send_Click" /></td></tr>
  </table>
</asp:Panel>
</div>
<asp:Literal ID="Literal1" runat="server" />
</form>
</body>
</html>
