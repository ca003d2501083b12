/*
 * Searches practice listings joined to their users and shows the results in a paged grid. The
 * first load fills the game and region lists. It then binds practices for a game ID from the query
 * string, and also raises that game's view count; with no such ID it binds every practice. If a
 * region ID is present as well, it rebinds by region. Every bind stores its SQL in Session["str"].
 * The search button replaces that query and the paging handlers reuse it, so paging keeps the last
 * filter across postbacks. Each grid row also fills its own game dropdown while the grid binds.
 */
using System;
using System.Data;
using System.Configuration;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

public partial class DLSearch : System.Web.UI.Page
{
    private int nGameNum;
    // 默认选择第一个游戏
    private int nGameID = 1;
    // 默认选择第一个地区
    private int nAddress = 1;
    /// <summary>
    /// Game ID read from the ID query value; TryParse sets it to 0 when the text is not a number.
    /// </summary>
    private int nGame = -1;
    private string str = "";
    /// <summary>
    /// Region ID read from the idd query value; TryParse sets it to 0 when parsing fails.
    /// </summary>
    private int AddressID = -1;
    private string adname = "";

    /// <summary>
    /// Supplies IsNumeric and GridView_BindPage; every bind passes it the grid along with all the
    /// pager buttons, the page box and the labels.
    /// </summary>
    AdminSite admin = new AdminSite();

    /// <summary>
    /// Binds dropdowns and the practice grid on the first load only. On a postback the search and
    /// paging handlers bind from Session["str"].
    /// </summary>
    protected void Page_Load(object sender, EventArgs e)
    {
        if (!Page.IsPostBack)
        {
            BinddlAddress();
            BindGame();
            BindAddress();
        }
        // A postback stops here, so the query-string binds below never replace a grid that the
        // search or paging handlers have just bound.
        if (Page.IsPostBack)
        {
            return;
        }

        if (Request.QueryString["ID"] != null && Request.QueryString["name"] != null)
        {
            // If the ID is not a number, the load ends with the dropdowns filled but the grid not
            // bound at all.
            if (!int.TryParse(Request.QueryString["ID"].ToString(), out nGame))
            {
                return;
            }
            SqlConnection myC = new SqlConnection(ConfigurationManager.ConnectionStrings["SQLCONNECTIONSTRING"].ConnectionString);
            myC.Open();
            // Each first load that carries an ID adds one to that game's view count.
            string AddNum = "UPDATE wan_Game SET GameNum=GameNum+1 where GameID=" + nGame.ToString();
            SqlCommand AddNumCommand = new SqlCommand(AddNum, myC);
            AddNumCommand.ExecuteNonQuery();
            myC.Close();
            BindPractice(nGame);
        }
        else
        {
            BindPractice();
        }

        // This runs after one of the binds above, so when both ID and idd are given, the region
        // listing is what shows. The game's view count has still been raised.
        if (Request.QueryString["idd"] != null && Request.QueryString["adname"] != null)
        {
            if (!int.TryParse(Request.QueryString["idd"].ToString(), out AddressID))
            {
                return;
            }
            BindPracticeByAddressID(AddressID);
        }
    }
    // 绑定游戏下拉列表
    private void BindGame()
    {
        wan_Game game = new wan_Game();
        SqlDataReader dr = game.GetGame();
        ddlGame.DataTextField = "GameName";
        ddlGame.DataValueField = "GameID";
        ddlGame.DataSource = dr;
        ddlGame.DataBind();
        dr.Close();
    }

    // 绑定陪练列表
    private void BindPractice()
    {
        Session["str"] = "SELECT wan_Practice.PracticeID,wan_Practice.PracticeName,wan_Practice.PracticeQQ,wan_Practice.PracticeSimple,wan_Practice.UserID,wan_Users.State FROM wan_Practice INNER JOIN wan_Users ON wan_Users.UserID=wan_Practice.UserID WHERE wan_Users.State=1";
        admin.GridView_BindPage(Session["str"].ToString(), grvPractice, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        litAddress.Text = "所有地区";
        litCount.Text = grvPractice.Rows.Count.ToString();
        litGameName.Text = "所有游戏";
    }

    private void BindAddress()
    {
        wan_Join join = new wan_Join();
        SqlDataReader dr = join.GetAddress();
        ddlAddress.DataTextField = "AddressName";
        ddlAddress.DataValueField = "AddressID";
        ddlAddress.DataSource = dr;
        ddlAddress.DataBind();
        dr.Close();
    }

    private void BinddlAddress()
    {
        wan_Join join = new wan_Join();
        SqlDataReader dr = join.GetAddress();
        dlAddress.DataSource = dr;
        dlAddress.DataBind();
        dr.Close();
    }

    protected void btnSearch_Click(object sender, ImageClickEventArgs e)
    {
        // The query takes the dropdowns' selected values, which replace anything the index-change
        // handlers stored in these fields.
        nGameID = int.Parse(ddlGame.SelectedValue);
        nAddress = int.Parse(ddlAddress.SelectedValue);
        // An empty name box searches by game and region only. Otherwise the practice name must
        // match exactly, with each single quote doubled inside the SQL literal.
        if (txtPracticeName.Text == "")
        {
            Session["str"] = "SELECT wan_Practice.PracticeID,wan_Practice.PracticeName,wan_Practice.PracticeQQ,wan_Practice.PracticeSimple,wan_Users.UserID FROM wan_Practice INNER JOIN wan_Users ON wan_Practice.UserID=wan_Users.UserID WHERE PracticeID IN(SELECT PracticeID FROM wan_PGame WHERE GameID='" + nGameID + "') AND wan_Practice.AddressID ='" + nAddress + "'AND wan_Users.State=1";
            admin.GridView_BindPage(Session["str"].ToString(), grvPractice, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            litAddress.Text = ddlAddress.SelectedItem.Text;
            // litCount takes the grid's Rows.Count, which is the number of rows bound to the page
            // being shown.
            litCount.Text = grvPractice.Rows.Count.ToString();
            litGameName.Text = ddlGame.SelectedItem.Text;
        }
        else
        {
            Session["str"] = "SELECT wan_Practice.PracticeID,wan_Practice.PracticeName,wan_Practice.PracticeQQ,wan_Practice.PracticeSimple,wan_Users.UserID FROM wan_Practice INNER JOIN wan_Users ON wan_Practice.UserID=wan_Users.UserID WHERE PracticeID IN(SELECT PracticeID FROM wan_PGame WHERE GameID='" + nGameID + "') AND wan_Practice.AddressID ='" + nAddress + "' AND wan_Practice.PracticeName = '" + txtPracticeName.Text.Replace("'", "''") + "' AND wan_Users.State=1";
            admin.GridView_BindPage(Session["str"].ToString(), grvPractice, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            litAddress.Text = ddlAddress.SelectedItem.Text;
            litCount.Text = grvPractice.Rows.Count.ToString();
            litGameName.Text = ddlGame.SelectedItem.Text;
        }


    }

    protected void ddlGame_SelectedIndexChanged(object sender, EventArgs e)
    {
        // Builds the ID from the entry's position in the list, not from SelectedValue, so the
        // third entry gives 3.
        nGameID = ddlGame.SelectedIndex + 1;
    }

    protected void ddlAddress_SelectedIndexChanged(object sender, EventArgs e)
    {
        // Same position-based rule as the game list: the first region entry gives 1.
        nAddress = ddlAddress.SelectedIndex + 1;
    }

    /// <summary>
    /// Lists practices that offer the given game, with DISTINCT keeping one row per practice across
    /// the comma join with wan_Users. The game name shown comes from the name query value,
    /// HTML-encoded. Page_Load checks that this value is present before calling here.
    /// </summary>
    private void BindPractice(int nGame)
    {
        // Only practices whose own user is active (State=1) are listed.
        Session["str"] = "SELECT DISTINCT(PracticeID),PracticeName,PracticeSimple,PracticeQQ FROM wan_Practice,wan_Users WHERE PracticeID IN(SELECT PracticeID FROM wan_PGame WHERE GameID='" + nGame + "') AND wan_Practice.UserID=wan_Users.UserID AND wan_Users.State=1";
        admin.GridView_BindPage(Session["str"].ToString(), grvPractice, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        litAddress.Text = "所有地区";
        litCount.Text = grvPractice.Rows.Count.ToString();
        litGameName.Text = HttpUtility.HtmlEncode(Request.QueryString["name"].ToString());
    }

    protected void grvPractice_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        if (e.Row.RowType == DataControlRowType.DataRow)
        {
            // Only data rows reach this point. Each one looks up its own practice's games, so
            // every row runs one extra query while the grid binds.
            DataRowView ddrv = (DataRowView)e.Row.DataItem;
            DropDownList ddlgame = (DropDownList)e.Row.FindControl("Game");
            if (ddrv["PracticeID"].ToString() != "")
            {
                wan_Game game = new wan_Game();
                SqlDataReader dr = game.GetPGameByID(int.Parse(ddrv["PracticeID"].ToString()));
                // A practice with no games leaves its row's dropdown as the markup defines it. The
                // reader is closed in either case.
                if (dr.HasRows)
                {
                    ddlgame.DataSource = dr;
                    ddlgame.DataValueField = "GameID";
                    ddlgame.DataTextField = "GameName";
                    ddlgame.DataBind();
                }
                dr.Close();

            }

        }
    }

    private void BindPracticeByAddressID(int nAddressID)
    {
        // Filters on wan_PGame.AddressID rather than wan_Practice.AddressID as the search does. It
        // uses the same two-table DISTINCT form as the game filter.
        Session["str"] = "SELECT DISTINCT(PracticeID),PracticeName,PracticeSimple,PracticeQQ FROM wan_Practice,wan_Users WHERE PracticeID IN(SELECT PracticeID FROM wan_PGame WHERE AddressID='" + nAddressID + "') AND wan_Practice.UserID=wan_Users.UserID AND wan_Users.State=1";
        admin.GridView_BindPage(Session["str"].ToString(), grvPractice, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        // The region name comes from the adname query value, which Page_Load requires before it
        // calls this method.
        litAddress.Text = HttpUtility.HtmlEncode(Request.QueryString["adname"].ToString());
        litCount.Text = grvPractice.Rows.Count.ToString();
        litGameName.Text = "所有游戏";
    }

    /// <summary>
    /// All paging handlers rebind from Session["str"], the query the last list or search stored.
    /// </summary>
    protected void FistPage_Click(object sender, EventArgs e)
    {
        grvPractice.PageIndex = 0;
        admin.GridView_BindPage(Session["str"].ToString(), grvPractice, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }

    protected void PrevPage_Click(object sender, EventArgs e)
    {
        // On the first page nothing happens, so the grid is not rebound.
        if (grvPractice.PageIndex > 0)
        {
            grvPractice.PageIndex -= 1;
            admin.GridView_BindPage(Session["str"].ToString(), grvPractice, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }

    protected void NextPage_Click(object sender, EventArgs e)
    {
        // On the last page nothing happens, so the grid is not rebound.
        if (grvPractice.PageIndex < grvPractice.PageCount - 1)
        {
            grvPractice.PageIndex += 1;
            admin.GridView_BindPage(Session["str"].ToString(), grvPractice, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }

    protected void LastPage_Click(object sender, EventArgs e)
    {
        grvPractice.PageIndex = grvPractice.PageCount - 1;
        admin.GridView_BindPage(Session["str"].ToString(), grvPractice, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }

    protected void GoToPage_Click(object sender, EventArgs e)
    {
        // With 5 pages, typing 9 gives page 5 and index 4. Typing 0 or text that is not a number
        // gives page 1 and index 0.
        int page = 0;
        if (!admin.IsNumeric(FreePage.Text))
        {
            page = 1;
        }
        else
        {
            page = int.Parse(FreePage.Text);
        }
        if (page < 1)
        {
            page = 1;
        }
        else if (page > grvPractice.PageCount)
        {
            page = grvPractice.PageCount;
        }
        grvPractice.PageIndex = page - 1;
        admin.GridView_BindPage(Session["str"].ToString(), grvPractice, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
}
