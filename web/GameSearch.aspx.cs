/*
 * Searches approved wan_Business orders (ShengHe=1) joined with their game name and shows them in
 * grdProgress. Page_Load fills the game dropdown and filters by the BusinessID, QQ or ID query
 * value, in that priority, or lists every approved order. Each search stores its SQL text in
 * Session["str"] and passes it with the pager controls to AdminSite.GridView_BindPage. The first,
 * prev, next, last and go handlers only move PageIndex and re-run that stored text, so a search
 * must have set it earlier. RowDataBound and State derive status and remaining days from
 * GameStart, the day count at the start of GameTask, and DelayTime.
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

public partial class GameSearch : System.Web.UI.Page
{
    /// <summary>
    /// Used only by the game search, which takes it from the game the dropdown shows.
    /// </summary>
    private int nGameID = 1;
    /// <summary>
    /// Filled from the BusinessID query value in Page_Load.
    /// </summary>
    private int nBusinessID = -1;
    /// <summary>
    /// Filled from the ID query value, which is then searched as a BusinessID.
    /// </summary>
    private int nPracticeID = -1;
    private string str="";
    /// <summary>
    /// One AdminSite per request serves the query binding and the numeric check in every handler.
    /// </summary>
    private AdminSite admin = new AdminSite();

    protected void Page_Load(object sender, EventArgs e)
    {
        if (!Page.IsPostBack)
        {
            // The dropdown is filled before any search, so it is populated whichever branch below
            // runs.
            BindGame();
            if (Request.QueryString["BusinessID"] != null)
            {
                // A BusinessID that is not a whole number ends Page_Load with the grid left
                // unbound.
                if (!int.TryParse(Request.QueryString["BusinessID"].ToString(), out nBusinessID))
{
 	                return;
                }
                else
                BindProgress(nBusinessID);
            }
            else if (Request.QueryString["QQ"] != null)
            {
                // QQ is checked only when BusinessID is absent; the string overload doubles single
                // quotes before putting the value into the SQL text.
                BindProgress(Request.QueryString["QQ"].ToString()); 
            }
            else if (Request.QueryString["ID"] != null)
            {
                // The ID value goes to the same int overload as BusinessID, so it is matched
                // against wan_Business.BusinessID.
                if (!int.TryParse(Request.QueryString["ID"].ToString(), out nPracticeID))
                {
                    return;
                }
                else
                BindProgress(nPracticeID);
            }
            else
                BindProgress();    
        }
        
    }
    protected string PartSubString(string s)
    {
        // Keeps 6 characters plus "...", so "abcdefgh" becomes "abcdef...".
        if (s.Length > 6)
        {
            return s.Substring(0, 6) + "...";
        }
        return s;
    }
    private void BindProgress()
    {
        // Has no game or id filter and returns every approved order; it is kept in Session so
        // paging postbacks can repeat it.
        Session["str"] = "SELECT wan_Business.BusinessID,wan_Business.GameID,wan_Business.GameMessage,wan_Business.GameTask,wan_Business.ShengHe,wan_Business.DelayTime,wan_Business.GameStart,wan_Business.State,wan_Game.GameName FROM wan_Business INNER JOIN wan_Game ON wan_Game.GameID=wan_Business.GameID WHERE wan_Business.ShengHe=1";
        admin.GridView_BindPage(Session["str"].ToString(), grdProgress, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    private void BindGame()
    {
        wan_Game wan = new wan_Game();
        SqlDataReader dr = wan.GetGame();
        ddlGame.DataTextField = "GameName";
        ddlGame.DataValueField = "GameID";
        ddlGame.DataSource = dr;
        ddlGame.DataBind();
        dr.Close();
        // The reader is closed once the dropdown holds its items. Index 1 preselects the second
        // game in the list.
        ddlGame.SelectedIndex = 1;
    }
    protected void ddlGame_SelectedIndexChanged(object sender, EventArgs e)
    {
        // The page object is rebuilt on each request, so this value lasts only for the current
        // postback; btnGame_Click reads SelectedValue itself.
        nGameID = ddlGame.SelectedIndex + 1;
    }
    protected void btnGame_Click(object sender, EventArgs e)
    {
        // Uses the selected item's GameID value, not its position, so the order of the list does
        // not matter.
        nGameID = int.Parse(ddlGame.SelectedValue);
        Session["str"] = "SELECT wan_Business.BusinessID,wan_Business.GameID,wan_Business.DelayTime,wan_Business.GameStart,wan_Business.GameMessage,wan_Business.GameTask,wan_Business.ShengHe,wan_Business.State,wan_Game.GameName FROM wan_Business INNER JOIN wan_Game ON wan_Game.GameID=wan_Business.GameID"+" WHERE wan_Business.GameID='" + nGameID + "' AND wan_Business.ShengHe=1";
        admin.GridView_BindPage(Session["str"].ToString(), grdProgress, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    private void BindProgress(int ID)
    {
        // Matches a single order by BusinessID among the approved ones.
        Session["str"] = "SELECT wan_Business.BusinessID,wan_Business.GameID,wan_Business.DelayTime,wan_Business.GameStart,wan_Business.GameMessage,wan_Business.GameTask,wan_Business.State,wan_Game.GameName,wan_Business.PracticeName,wan_Business.ShengHe,wan_Business.CreateTime FROM wan_Business INNER JOIN wan_Game ON wan_Game.GameID=wan_Business.GameID WHERE wan_Business.BusinessID='" + ID + "'"+" AND wan_Business.ShengHe=1";
        admin.GridView_BindPage(Session["str"].ToString(), grdProgress, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    private void BindProgress(string QQ)
    {
        Session["str"] = "SELECT wan_Business.BusinessID,wan_Business.GameID,wan_Business.DelayTime,wan_Business.GameStart,wan_Business.GameMessage,wan_Business.GameTask,wan_Business.State,wan_Game.GameName,wan_Business.PracticeName,wan_Business.ShengHe,wan_Business.CreateTime FROM wan_Business INNER JOIN wan_Game ON wan_Game.GameID=wan_Business.GameID WHERE wan_Business.QQ='" + QQ.Replace("'", "''") + "'"+" AND wan_Business.ShengHe=1";
        admin.GridView_BindPage(Session["str"].ToString(), grdProgress, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    protected void btnQQ_Click(object sender, EventArgs e)
    {
        if (txtQQ.Text != "")
        {
            // Empty text skips the search. After binding, the box is cleared so the next postback
            // starts blank.
            Session["str"] = "SELECT wan_Business.BusinessID,wan_Business.GameID,wan_Business.DelayTime,wan_Business.GameStart,wan_Business.GameMessage,wan_Business.GameTask,wan_Business.State,wan_Game.GameName,wan_Business.PracticeName,wan_Business.ShengHe,wan_Business.CreateTime FROM wan_Business INNER JOIN wan_Game ON wan_Game.GameID=wan_Business.GameID WHERE wan_Business.QQ='" + txtQQ.Text.Replace("'", "''") + "'"+" AND wan_Business.ShengHe=1";
            admin.GridView_BindPage(Session["str"].ToString(), grdProgress, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            txtQQ.Text = "";
        }
    }
    protected void btnID_Click(object sender, EventArgs e)
    {
        if (txtID.Text != "")
        {
            // Text that is not a whole number matches no order (BusinessID 0).
            int nSearchID;
            Session["str"] = "SELECT wan_Business.BusinessID,wan_Business.GameID,wan_Business.DelayTime,wan_Business.GameStart,wan_Business.GameMessage,wan_Business.GameTask,wan_Business.State,wan_Game.GameName,wan_Business.PracticeName,wan_Business.ShengHe,wan_Business.CreateTime FROM wan_Business INNER JOIN wan_Game ON wan_Game.GameID=wan_Business.GameID WHERE wan_Business.BusinessID='" + (int.TryParse(txtID.Text.Trim(), out nSearchID) ? nSearchID : 0) + "'"+" AND wan_Business.ShengHe=1";
            admin.GridView_BindPage(Session["str"].ToString(), grdProgress, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            txtID.Text = "";
        }
    }
    protected string State(int nBusinessID)
    {
        string str = "";
        wan_Business wan = new wan_Business();
        SqlDataReader dr = wan.GetBusinessTwo(nBusinessID);
        if (dr.Read())
        {
            // A status is set only once GameStart has passed; when there is no row or the start is
            // still ahead, the result is an empty string.
            if (Convert.ToDateTime(dr["GameStart"].ToString()) <= DateTime.Now)
            {
                if (int.Parse(dr["State"].ToString()) == 0)
                {
                    int index = dr["GameTask"].ToString().IndexOf("天等级");
                    // GameTask must start with a day count before the marker "天等级". For "30天等级..."
                    // with DelayTime 5, the end is GameStart plus 35 days.
                    int nDuration = int.Parse(dr["GameTask"].ToString().Substring(0, index));
                    int delayTime = int.Parse(dr["DelayTime"].ToString());
                    int delayTimeNow = nDuration + delayTime;
                    DateTime time = Convert.ToDateTime(dr["GameStart"].ToString()).AddDays(delayTimeNow);
                    // While State is 0, the in-progress text is returned only if the end is still
                    // ahead; after it, the result stays empty.
                    if ((time - DateTime.Now).TotalHours> 0)
                    {
                        str = "代练中";
                    }
                }
                else if(int.Parse(dr["State"].ToString())==1)
                {
                    str = "已完成";

                }
                else
                {
                    // Any State other than 0 or 1 gets the accepted text.
                    str = "已受理";
                }
                // ShengHe "0" replaces whichever status was chosen above.
                if (dr["ShengHe"].ToString() == "0")
                {
                    str = "未受理";
                }
            }
           
        }
        // The reader is closed before returning on every path.
        dr.Close();
        return str;
    }

    protected void FistPage_Click(object sender, EventArgs e)
    {
        grdProgress.PageIndex = 0;
        admin.GridView_BindPage(Session["str"].ToString(), grdProgress, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    protected void PrevPage_Click(object sender, EventArgs e)
    {
        // Prev and next rebind only when they actually move, so a click at either end does
        // nothing.
        if (grdProgress.PageIndex > 0)
        {
            grdProgress.PageIndex = grdProgress.PageIndex - 1;
            admin.GridView_BindPage(Session["str"].ToString(), grdProgress, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }
    protected void NextPage_Click(object sender, EventArgs e)
    {
        if (grdProgress.PageIndex < grdProgress.PageCount - 1)
        {
            grdProgress.PageIndex = grdProgress.PageIndex + 1;
            admin.GridView_BindPage(Session["str"].ToString(), grdProgress, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }
    protected void LastPage_Click(object sender, EventArgs e)
    {
        // First and last always rebind, even when the grid is already on that page.
        grdProgress.PageIndex = grdProgress.PageCount - 1;
        admin.GridView_BindPage(Session["str"].ToString(), grdProgress, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    protected void GoToPage_Click(object sender, EventArgs e)
    {
        int n;
        // Non-numeric input goes to page 1, and numbers are clamped to 1..PageCount, so "9" with 4
        // pages shows page 4 (index 3).
        if (!admin.IsNumeric(FreePage.Text))
        {
            n = 1;
        }
        else
        {
            n = int.Parse(FreePage.Text);
        }
        if (n < 1)
            n = 1;
        else if (n > grdProgress.PageCount)
            n = grdProgress.PageCount;
        grdProgress.PageIndex = n - 1;
        admin.GridView_BindPage(Session["str"].ToString(), grdProgress, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    protected void grdProgress_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        if (e.Row.RowType == DataControlRowType.DataRow)
        {
            // The hover script keeps the row's old colour in the script variable currentcolor and
            // restores it on mouseout.
            e.Row.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#E4E4E4',this.style.fontWeight='';");
            e.Row.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor,this.style.fontWeight='';");
        }
        if (e.Row.RowType == DataControlRowType.DataRow)
        {
            DataRowView drv = (DataRowView)e.Row.DataItem;
            Literal litTime = (Literal)e.Row.FindControl("litTime");

            Literal litState = (Literal)e.Row.FindControl("litState");
            int index = drv["GameTask"].ToString().IndexOf("天等级");
            // Uses the same end rule as State: the leading day count of GameTask plus DelayTime
            // days after GameStart.
            int nDuration = int.Parse(drv["GameTask"].ToString().Substring(0, index));
            int delayTime = int.Parse(drv["DelayTime"].ToString());
            int delayTimeNow = nDuration + delayTime;
            DateTime time = Convert.ToDateTime(drv["GameStart"].ToString()).AddDays(delayTimeNow);
            TimeSpan span = time.Subtract(DateTime.Now);
            if (Convert.ToDateTime(drv["GameStart"].ToString()) <= DateTime.Now)
            {
                if (int.Parse(drv["State"].ToString()) == 0)
                {
                    // A started order with State 0 that is past its end gets no status text.
                    if (time > DateTime.Now)
                    {
                        litState.Text = "<span style='color:#009900'>代练中</span>";
                    }
                }
                else if (int.Parse(drv["State"].ToString()) == 1)
                {
                    litState.Text = "<span style='color:#0000FF'>已完成</span>";
                    litTime.Text = "---";
                }
            }
            else
            {
                // An order whose GameStart is still ahead shows as accepted, whatever its State.
                litState.Text = "已受理";
                litTime.Text = "---";
            }
            // This runs last, so it replaces "---" whenever span.Days is not negative. Days
            // truncates toward zero: 2.5 days left shows 2, and 12 hours overdue still shows 0.
            if (span.Days >= 0)
            {
                litTime.Text = "剩余" + span.Days.ToString() + "天";
            }
        }
    }
}
