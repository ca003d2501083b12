/*
 * Lists every message joined to its game name, newest first, in a paged grid with first, previous,
 * next, last and jump-to-page controls. The query text is kept in Session["str"]. BindSearch
 * writes it, and each paging handler reads it back, moves grvSearch.PageIndex, and passes the
 * text, the grid and the paging controls to AdminSite.GridView_BindPage. Date and PartSubString
 * are per-row helpers for the grid markup.
 */
using System;
using System.Configuration;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

public partial class AllMySearch : System.Web.UI.Page
{
    protected GridView grvSearch;
    protected Label SumPage;
    protected LinkButton FistPage;
    protected LinkButton PrevPage;
    protected LinkButton NextPage;
    protected LinkButton LastPage;
    protected Label FenList;
    protected TextBox FreePage;
    protected Button GoToPage;

    string str = "";
    /// <summary>
    /// Shared helper that does the paged binding and the numeric check for the jump box.
    /// </summary>
    AdminSite admin = new AdminSite();
    SqlConnection con = new SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings["SQLCONNECTIONSTRING"].ConnectionString);
    protected void Page_Load(object sender, EventArgs e)
    {
        // 会话过期后Session["str"]已丢失，翻页前重新生成查询
        if (!Page.IsPostBack || Session["str"] == null)
        {
            BindSearch();
        }
    }
    private void BindSearch()
    {
        con.Open();
        // Kept in session so that the paging handlers, which run on postbacks without BindSearch,
        // can rebind the same query.
        Session["str"] = "SELECT wan_Message.*,wan_Game.GameName FROM wan_Message INNER JOIN wan_Game ON wan_Message.GameID=wan_Game.GameID ORDER BY MessageTime DESC";
        admin.GridView_BindPage(Session["str"].ToString(), grvSearch, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        con.Close();
    }
    protected string Date(DateTime dt)
    {
        string str = "";
        TimeSpan ts;
        int days;
        DateTime now = DateTime.Now;
        // Subtracts dt from today's midnight, so the time of day in dt shortens the span: a
        // message from yesterday at 18:00 gives 6 hours, and Days is 0.
        ts = DateTime.Parse(now.Date.ToShortDateString()) - DateTime.Parse(dt.ToString());
        days = ts.Days;
        // Any value of 3 or less returns the icon markup; larger values return the empty string.
        if (days <= 3)
        {
            str = "<img border='0' src='App_Themes/Win/Images/new.gif'/>";
        }
        return str;
    }
    protected string PartSubString(string s)
    {
        // Example: a 30-character message becomes its first 25 characters plus "...", 28
        // characters in all; text of 25 characters or fewer comes back unchanged.
        if (s.Length > 25)
        {
            return s.Substring(0, 25) + "...";
        }
        return s;
    }
    protected void FistPage_Click(object sender, EventArgs e)
    {
        grvSearch.PageIndex = 0;
        admin.GridView_BindPage(Session["str"].ToString(), grvSearch, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }

    protected void PrevPage_Click(object sender, EventArgs e)
    {
        // Stops at the first page so that PageIndex never goes below 0.
        if (grvSearch.PageIndex > 0)
        {
            grvSearch.PageIndex -= 1;
            admin.GridView_BindPage(Session["str"].ToString(), grvSearch, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }

    protected void NextPage_Click(object sender, EventArgs e)
    {
        // PageCount - 1 is the last valid index, so a click on the last page leaves the grid as it
        // is.
        if (grvSearch.PageIndex < grvSearch.PageCount - 1)
        {
            grvSearch.PageIndex += 1;
            admin.GridView_BindPage(Session["str"].ToString(), grvSearch, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }

    protected void LastPage_Click(object sender, EventArgs e)
    {
        grvSearch.PageIndex = grvSearch.PageCount - 1;
        admin.GridView_BindPage(Session["str"].ToString(), grvSearch, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }

    protected void GoToPage_Click(object sender, EventArgs e)
    {
        int nIndex = 0;
        // Text that fails the numeric check jumps to page 1.
        if (!admin.IsNumeric(FreePage.Text))
        {
            nIndex = 1;
        }
        else
        {
            nIndex = int.Parse(FreePage.Text);
        }
        // Clamps the 1-based entry to the range 1..PageCount: "7" with 5 pages goes to page 5,
        // which is PageIndex 4.
        if (nIndex < 1)
        {
            nIndex = 1;
        }
        else if (nIndex > grvSearch.PageCount)
        {
            nIndex = grvSearch.PageCount;
        }
        grvSearch.PageIndex = nIndex - 1;
        admin.GridView_BindPage(Session["str"].ToString(), grvSearch, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
}
