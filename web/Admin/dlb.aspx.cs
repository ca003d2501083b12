/*
 * Lists practice records joined to their owning user and address. It offers paging, state filters,
 * a keyword search, per-row delete and view, batch delete, approve, lock and unlock on checked
 * rows, and a message to checked users. Session["str"] holds the SQL of the current listing and
 * Session["tishi"] holds its caption. Each handler that changes data or paging reruns
 * Session["str"] through GridView_BindPage, then calls GridViewPiLiang. Both session values are
 * first set on the initial GET and are shared by every page open in that session.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;
using System.Text;
using System.Drawing;

public partial class Admin_dlb : System.Web.UI.Page
{
    /// <summary>
    /// One AdminSite instance per request serves every data, paging and helper call below.
    /// </summary>
    private AdminSite Admin_SQL = new AdminSite();    
    /// <summary>
    /// A scratch field that each handler overwrites with the SQL text it is about to run.
    /// </summary>
    private string str = "";

    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite user = new UserSite();
        // When admin_NoTop(false) returns true, the load stops before the role check and binding.
        if (user.admin_NoTop(false))
        { return; }

        AdminSite auth = new AdminSite();
        // Role code 3001 is required; otherwise the request goes to Error.aspx.
        if (!auth.AdminRole(3001))
        {
            Response.Redirect("Error.aspx");
            return;
        }

        if (!Page.IsPostBack)
        { 
            Session["tishi"] = "代练吧管理首页";
            // The default listing holds every practice with its user's state, newest user ID
            // first. It is stored so that later paging postbacks rerun the same query.
            Session["str"] = "select PracticeID,PracticeName,AddressName,PracticeRealName,wan_Users.State as State,wan_Users.UserID as UserID from wan_Users,wan_Practice,wan_Address where wan_Users.UserID=wan_Practice.UserID and wan_Address.AddressID=wan_Practice.AddressID order by wan_Users.UserID desc";
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
        }
    }

    #region 前五个按钮及查询按钮===========================
    protected void FistPage_Click(object sender, EventArgs e)
    {
        // The index is set before rebinding, so the rebind starts from the new page.
        GridView1.PageIndex = 0;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }

    protected void PrevPage_Click(object sender, EventArgs e)
    {
        // This guard keeps the index from going below zero on the first page.
        if (GridView1.PageIndex > 0)
        {
            GridView1.PageIndex = GridView1.PageIndex - 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
        }
    }
    protected void NextPage_Click(object sender, EventArgs e)
    {
        // This guard stops at the last index, which is PageCount - 1.
        if (GridView1.PageIndex < GridView1.PageCount - 1)
        {
            GridView1.PageIndex = GridView1.PageIndex + 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
        }
    }
    protected void LastPage_Click(object sender, EventArgs e)
    {
        // With 5 pages, the last index is 4.
        GridView1.PageIndex = GridView1.PageCount - 1;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    protected void GoToPage_Click(object sender, EventArgs e)
    {
        int i = 0;
        // Input that IsNumeric rejects falls back to page 1.
        if (!Admin_SQL.IsNumeric(FreePage.Text))
        { i = 1; }
        else
        { i = int.Parse(FreePage.Text);  }
        // The typed number is clamped to the range 1..PageCount and then made zero-based. For
        // example, "0" goes to index 0, and "9" with 5 pages goes to page 5, index 4.
        if (i < 1)
        { i = 1; }
        else if (i > GridView1.PageCount)
        { i = GridView1.PageCount;}
        GridView1.PageIndex = i-1;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();

    }

    //总列表按钮
    protected void AllList_Click(object sender, EventArgs e)
    {
        Session["tishi"] = "代练吧管理首页";
        Session["str"] = "select PracticeID,PracticeName,AddressName,PracticeRealName,wan_Users.State as State,wan_Users.UserID as UserID from wan_Users,wan_Practice,wan_Address where wan_Users.UserID=wan_Practice.UserID and wan_Address.AddressID=wan_Practice.AddressID order by wan_Users.UserID desc";
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }

    //已审核按钮
    protected void YiList_Click(object sender, EventArgs e)
    {
        Session["tishi"] = "已审核代练吧";
        // Lists only rows with State 1. The batch buttons write the same codes 0, 1 and 2, and
        // GridView1_RowDataBound shows them.
        Session["str"] = "select PracticeID,PracticeName,AddressName,PracticeRealName,wan_Users.State as State,wan_Users.UserID as UserID from wan_Users,wan_Practice,wan_Address where wan_Users.UserID=wan_Practice.UserID and wan_Address.AddressID=wan_Practice.AddressID and wan_Users.State=1 order by wan_Users.UserID desc";
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    //待审核按钮
    protected void DaiList_Click(object sender, EventArgs e)
    {
        Session["tishi"] = "待审核代练吧";
        Session["str"] = "select PracticeID,PracticeName,AddressName,PracticeRealName,wan_Users.State as State,wan_Users.UserID as UserID from wan_Users,wan_Practice,wan_Address where wan_Users.UserID=wan_Practice.UserID and wan_Address.AddressID=wan_Practice.AddressID and wan_Users.State=0 order by wan_Users.UserID desc";
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    //已锁定按钮
    protected void LockedList_Click(object sender, EventArgs e)
    {
        Session["tishi"] = "已锁定代练吧";
        Session["str"] = "select PracticeID,PracticeName,AddressName,PracticeRealName,wan_Users.State as State,wan_Users.UserID as UserID from wan_Users,wan_Practice,wan_Address where wan_Users.UserID=wan_Practice.UserID and wan_Address.AddressID=wan_Practice.AddressID and wan_Users.State=2 order by wan_Users.UserID desc";
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    //查询按钮
    protected void ChaXun_Click(object sender, EventArgs e)
    {
        // XChoose's value must parse as an int. Any value other than 1, 2 or 3 leaves
        // Session["str"] as it was, so the previous listing is rebound.
        string xuanze = XChoose.SelectedValue;
        string guanjian = Admin_SQL.FiltChar(GuanJianZi.Text.Trim());
        switch (int.Parse(xuanze))
        {
            case 1:
                // A blank or non-numeric keyword becomes "0", so the query still has a number
                // after the equals sign.
                if (guanjian == "" || !Admin_SQL.IsNumeric(guanjian))
                { guanjian = "0"; }
                Session["str"] = "select PracticeID,PracticeName,AddressName,PracticeRealName,wan_Users.State as State,wan_Users.UserID as UserID from wan_Users,wan_Practice,wan_Address where wan_Users.UserID=wan_Practice.UserID and wan_Address.AddressID=wan_Practice.AddressID and wan_Practice.PracticeID=" + guanjian + " order by wan_Users.UserID desc";
                break;
            case 2:
                // Case 2 matches the keyword anywhere in PracticeName.
                Session["str"] = "select PracticeID,PracticeName,AddressName,PracticeRealName,wan_Users.State as State,wan_Users.UserID as UserID from wan_Users,wan_Practice,wan_Address where wan_Users.UserID=wan_Practice.UserID and wan_Address.AddressID=wan_Practice.AddressID and wan_Practice.PracticeName like '%" + guanjian + "%' order by wan_Users.UserID desc";
                break;
            case 3:
                if (guanjian == "" || !Admin_SQL.IsNumeric(guanjian))
                { guanjian = "0"; }
                // Case 3 finds the practice that owns the given BusinessID through wan_Business.
                Session["str"] = "select wan_Practice.PracticeID,wan_Practice.PracticeName,AddressName,wan_Users.State as State,PracticeRealName,wan_Users.UserID as UserID from wan_Users,wan_Practice,wan_Address,wan_Business where wan_Users.UserID=wan_Practice.UserID and wan_Address.AddressID=wan_Practice.AddressID and wan_Business.PracticeID=wan_Practice.PracticeID and wan_Business.BusinessID=" + guanjian + " order by wan_Users.UserID desc";
                break;
        }
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    #endregion

    #region 重要事件 如锁定  批量操作
    
    //查看资料 删除
    protected void GridView1_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        // The command argument is a user ID. That user's practice rows are deleted first, then the
        // user row, and then the current listing is rebound.
        if (e.CommandName == "Delet")
        {
            //====删除代练吧
            string userID = e.CommandArgument.ToString();
            str = "delete wan_Practice where UserID=" + userID;
            Admin_SQL.SQL_Execute(str);
            str = "delete wan_Users where UserID=" + userID;
            Admin_SQL.SQL_Execute(str);
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
        }
        if (e.CommandName == "KanZiLiao")
        {
            string userID = e.CommandArgument.ToString();
            // Opens the detail page for that user in place of this one.
            Response.Redirect("newshowN.aspx?UserID=" + userID);
        }
    }

    //批量删除操作
    protected void BatchDele_Click(object sender, EventArgs e)
    {
        StringBuilder liststr_Select = new StringBuilder();
        // The IDs of the checked rows come back as one string. That string goes into both IN
        // lists, practice rows before user rows, as in the single delete.
        liststr_Select = Admin_SQL.SumRecordID(GridView1, "xuanze", "KanZiLiao");
        str = "delete wan_Practice where UserID in (" + liststr_Select.ToString() + ")";
        Admin_SQL.SQL_Execute(str);
        str = "delete wan_Users where UserID in (" + liststr_Select.ToString() + ")";
        Admin_SQL.SQL_Execute(str);
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }

    //批量会核操作
    protected void BatchHenHe_Click(object sender, EventArgs e)
    { 
        StringBuilder liststr_Select = new StringBuilder();
        liststr_Select = Admin_SQL.SumRecordID(GridView1, "xuanze", "KanZiLiao");
        // Approve sets State to 1, the value YiList_Click filters on.
        str = "update wan_Users set State=1 where UserID in (" + liststr_Select.ToString() + ")";
        Admin_SQL.SQL_Execute(str);
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang(); 
    }

    //批量锁定操作
    protected void BatchLock_Click(object sender, EventArgs e)
    {
        StringBuilder liststr_Select = new StringBuilder();
        liststr_Select = Admin_SQL.SumRecordID(GridView1, "xuanze", "KanZiLiao");
        // Lock sets State to 2, the value LockedList_Click filters on.
        str = "update wan_Users set State=2 where UserID in (" + liststr_Select.ToString() + ")";
        Admin_SQL.SQL_Execute(str);
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }

    //批量开锁操作
    protected void BatchKaiLock_Click(object sender, EventArgs e)
    {
        StringBuilder liststr_Select = new StringBuilder();
        liststr_Select = Admin_SQL.SumRecordID(GridView1, "xuanze", "KanZiLiao");
        // Unlock sets State back to 0, the value DaiList_Click lists, so an unlocked user shows as
        // waiting for review again.
        str = "update wan_Users set State=0 where UserID in (" + liststr_Select.ToString() + ")";
        Admin_SQL.SQL_Execute(str);
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }

    //批量操作的复选存在否
    protected void GridViewPiLiang()
    {
        // Session["tishi"] must already be set by the first load or a filter button, so the
        // caption follows the last listing chosen.
        DH.Text = Session["tishi"].ToString();

        // With no rows on the current page, the four batch buttons are off and the quanfa panel is
        // hidden, so no batch action or mass message can start. Any row turns them all back on.
        if (GridView1.Rows.Count < 1)
        {
            BatchDele.Enabled = false;
            BatchHenHe.Enabled = false;
            BatchLock.Enabled = false;
            BatchKaiLock.Enabled = false; 
            quanfa.Visible = false;
        }
        else
        {
            BatchDele.Enabled = true;
            BatchHenHe.Enabled = true;
            BatchLock.Enabled = true;
            BatchKaiLock.Enabled = true;
            quanfa.Visible = true;
        }
    }

    #endregion

    #region 状态及订单显示
    
    protected void GridView1_RowDataBound(object sender, System.Web.UI.WebControls.GridViewRowEventArgs e)
    {
        if (e.Row.RowType == DataControlRowType.DataRow)//如果是数据行
        {
            // The cast holds only when the grid's source yields DataRowView items, such as a
            // DataTable or DataView, so GridView_BindPage must bind that kind of source.
            DataRowView dr = (DataRowView)e.Row.DataItem;//获取绑定数据源中对应行的数据
            Label stateLabel = (Label)e.Row.FindControl("State");
            Literal BusinessX = (Literal)e.Row.FindControl("KanDan");

            // State values other than 0, 1 and 2 leave the label's text and colour as the markup
            // set them.
            int state = int.Parse(dr["State"].ToString());
            switch (state)
            {
                case 0: stateLabel.Text = "待审核"; stateLabel.ForeColor = Color.Blue; break;
                case 1: stateLabel.Text = "已审核"; stateLabel.ForeColor = Color.Black; break;
                case 2: stateLabel.Text = "已锁定"; stateLabel.ForeColor = Color.Red; break;
            }

            // Each data row runs its own count query, limited to businesses where ShengHe is 1, so
            // a page of 20 rows issues 20 counts.
            str = "select BusinessID from wan_Business where ShengHe=1 and PracticeID=" + dr["PracticeID"].ToString();
            int BusinessCount = Admin_SQL.GetDataCount(str);
            if (BusinessCount < 1)
            { BusinessX.Text = "无订单"; }
            else
            {
                // When there is a count, the cell becomes a red link to newshowddN.aspx for this
                // practice, opened in the frame or window named right.
                BusinessX.Text = "<a href='newshowddN.aspx?PracticeID=" + dr["PracticeID"].ToString() + "' target='right'style='color:#FF0000'>共" + BusinessCount.ToString() + "条</a>";
            }
        }
    }

    #endregion

    #region 群发信息
    protected void Send_Click(object sender, EventArgs e)
    {
        // Title and body both pass through FiltChar before they are placed between quotes in the
        // insert.
        string titleStr = Admin_SQL.FiltChar(biaoti.Text.Trim());
        string textStr = Admin_SQL.FiltChar(zhengwen.Text.Trim());
        StringBuilder liststr_Select = new StringBuilder();
        liststr_Select = Admin_SQL.SumRecordID(GridView1, "xuanze", "KanZiLiao");

        // Every ",0" is removed before the test, and when exactly "0" remains, nothing is inserted
        // and no message shows. For example, "5,0,7" becomes "5,7" and two messages are inserted.
        if (liststr_Select.ToString().Replace(",0", "") != "0")
        {
            string k = liststr_Select.ToString().Replace(",0", "");
            string[] J_Array = k.Split(',');
            foreach (string J_s in J_Array)
            {
                // Inserts one row per user ID. LeaveTime is DateTime.Now formatted by the server's
                // current culture, and ToWho is always '0'.
                str = "insert wan_LeaveWord (LeaveBody,LeaveTime,LeaveTitle,ToWho,UserID) values ('" + textStr + "','" + DateTime.Now.ToString() + "','" + titleStr + "','0','" + J_s + "')";
                Admin_SQL.SQL_Execute(str);
            }
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
            // The reported count is the number of IDs the loop used.
            Literal1.Text = Admin_SQL.ErrStr("系统信息提示", "群发信息成功！<br/>群发对象为" + J_Array.Length.ToString() + "人", "Errr",false);
        }
    }
    #endregion
}
