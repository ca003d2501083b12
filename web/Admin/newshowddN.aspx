<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_newshowddN" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>代练吧担保单</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<div style="margin:6px 0">
  <b>该代练吧的担保单</b>　<a href="dldd.aspx">全部担保单</a>
  　查询：<asp:DropDownList ID="XChoose" runat="server">
    <asp:ListItem Value="1">代练吧编号</asp:ListItem>
    <asp:ListItem Value="2">代练吧名称</asp:ListItem>
    <asp:ListItem Value="3">担保单号</asp:ListItem>
  </asp:DropDownList>
  <asp:TextBox ID="GuanJianZi" runat="server" Width="120" />
  <asp:Button ID="ChaXun" runat="server" Text="查询" OnClick="ChaXun_Click" />
</div>
<asp:GridView ID="GridView1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="15"
  Width="100%" CellPadding="3" OnRowCommand="GridView1_RowCommand" OnRowDataBound="GridView1_RowDataBound">
  <PagerSettings Visible="False" />
  <HeaderStyle BackColor="#449AE8" ForeColor="White" />
  <Columns>
    <asp:TemplateField HeaderText="选择"><ItemTemplate><asp:CheckBox ID="xuanze" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:BoundField DataField="BusinessID" HeaderText="担保单号" />
    <asp:BoundField DataField="GameName" HeaderText="游戏" />
    <asp:BoundField DataField="GameTask" HeaderText="代练任务" />
    <asp:TemplateField HeaderText="代练吧"><ItemTemplate><%# Eval("PracticeName") %>（<%# Eval("PracticeID") %>）</ItemTemplate></asp:TemplateField>
    <asp:BoundField DataField="CreateTime" HeaderText="下单时间" />
    <asp:TemplateField HeaderText="进度"><ItemTemplate><asp:Literal ID="JinDuState" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="结算"><ItemTemplate><asp:Literal ID="JieSuanState" runat="server" /></ItemTemplate></asp:TemplateField>
    <asp:TemplateField HeaderText="操作">
      <ItemTemplate>
        <asp:LinkButton ID="KanZiLiao" runat="server" CommandName="KanZiLiao" CommandArgument='<%# Eval("BusinessID") %>'>查看</asp:LinkButton>
        <asp:LinkButton ID="Delet" runat="server" CommandName="Delet" CommandArgument='<%# Eval("BusinessID") %>' OnClientClick="return confirm('确定删除此担保单？');">删除</asp:LinkButton>
      </ItemTemplate>
    </asp:TemplateField>
  </Columns>
  <EmptyDataTemplate>没有担保单</EmptyDataTemplate>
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
  所选担保单：
  <asp:Button ID="BatchOver" runat="server" Text="设为已完成" OnClick="BatchOver_Click" />
  <asp:Button ID="BatchIng" runat="server" Text="设为代练中" OnClick="BatchIng_Click" />
  <asp:Button ID="BatchDele" runat="server" Text="删除" OnClick="BatchDele_Click" OnClientClick="return confirm('确定删除所选担保单？');" />
</div>
<div id="jiesuan" style="display:none;border:1px solid #449AE8;padding:6px;margin:6px 0">
  <b>结算担保单 <span id="ddhao"></span></b><br />
  <asp:HiddenField ID="DDID" runat="server" />
  转款方式：<asp:DropDownList ID="FangShi" runat="server" />
  金额：<asp:TextBox ID="JinE" runat="server" Width="80" />
  日期：<asp:TextBox ID="RiQi" runat="server" Width="90" />
  <asp:Button ID="jisuandingdan" runat="server" Text="结算" OnClick="jisuandingdan_Click" />
  <input type="button" value="取消" onclick="document.getElementById('jiesuan').style.display='none';" />
</div>
<script type="text/javascript">
function GetID(id) {
  document.getElementById("<%= DDID.ClientID %>").value = id;
  document.getElementById("ddhao").innerHTML = id;
}
function show() { document.getElementById("jiesuan").style.display = "block"; }
</script>
</form>
</body>
</html>
