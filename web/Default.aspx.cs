/*
 * Builds the home page. Every request sets the style and title from AdminSite and rebinds orders,
 * customer QQs, the join list, the demand grid, the phone, the movement, notice and help lists,
 * three bank blocks, the logo and a literal. Only the game list and game dropdown are bound on
 * first load. The three LBView handlers switch MultiView1 tabs, btnPublish_Click stores a demand,
 * and lbSearch_Click redirects to GameSearch. The RowDataBound handlers add hover script and work
 * out each order's state.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Web.SessionState;

using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

///
/// 游戏中心
///

public partial class _Default : System.Web.UI.Page,IRequiresSessionState
{
    protected void Page_Load(object sender, EventArgs e)
    {
        AdminSite AS = new AdminSite();
        mycss.InnerHtml = AS.GetCssPass();
        mycss.Title = AS.GetTitle();

        // Binding ddlGame only once keeps the user's choice for btnPublish_Click. Rebinding on
        // postback would replace the items and lose SelectedValue.
        if (!this.IsPostBack)
        {
            this.BinddlGame();
            this.BindddlGame();

        }

        this.BindOrder();
        this.BindCustomQQ();
        this.GetJoin();
        this.BindMessageSearch();
        this.GetCompanyPhone();
        this.BindlDong();
        this.BinddlNotice();
        this.BinddlHelp();
//***银行帐户

        ShowBank1();
        ShowBank2();
        ShowBank3();
//***公司LOGO

        wan_Company myCompany = new wan_Company();
        SqlDataReader myReader = myCompany.GetCompanyLogo();
        if (myReader.Read())
        {
            // The stored Url is appended to "~", so "/Images/logo.gif" becomes
            // "~/Images/logo.gif".
            this.img.ImageUrl = "~" + myReader["Url"].ToString();
        }
        myReader.Close();

//***WWW

        Literal1.Text = AS.WriteWWW();
    }

    protected void LBView1_Click(object sender, EventArgs e)
    {
        // Only the clicked tab's cell gets SelectedTopBorder, and the other two are reset.
        this.MultiView1.ActiveViewIndex = 0;
        Cell1.Attributes["class"] = "SelectedTopBorder";
        Cell2.Attributes["class"] = "TopBorder";
        Cell3.Attributes["class"] = "TopBorder";

    }

    protected void LBView2_Click(object sender, EventArgs e)
    {
        this.MultiView1.ActiveViewIndex = 1;
        Cell1.Attributes["class"] = "TopBorder";
        Cell2.Attributes["class"] = "SelectedTopBorder";
        Cell3.Attributes["class"] = "TopBorder";
    }

    protected void LBView3_Click(object sender, EventArgs e)
    {
        this.MultiView1.ActiveViewIndex = 2;
        Cell1.Attributes["class"] = "TopBorder";
        Cell2.Attributes["class"] = "TopBorder";
        Cell3.Attributes["class"] = "SelectedTopBorder";
    }

    /// 绑定公告信息

    private void BinddlNotice()
    {
        wan_Notice myNotice = new wan_Notice();
        
        SqlDataReader myReader = myNotice.GetNotice();

        this.dlNotice.DataSource = myReader;
        this.dlNotice.DataBind();
        myReader.Close();
        
    }

    /// 绑定帮助信息

    private void BinddlHelp()
    {
        wan_Help myHelp = new wan_Help();
        SqlDataReader myReader = myHelp.GetHelpTop5();

        this.dlHelp.DataSource = myReader;
        this.dlHelp.DataBind();
        myReader.Close();

    }

    /// 绑定工作动态

    private void BindlDong()
    {
        wan_LeaveWord myLeaveWord = new wan_LeaveWord();
        SqlDataReader myReader = myLeaveWord.GetMoveMentTop5();
        dlDong.DataSource = myReader;
        dlDong.DataBind();
        myReader.Close();
    }

    private void BinddlGame()
    {
        wan_Game myGame = new wan_Game();
        SqlDataReader myReader = myGame.GetGame();

        this.dlGame.DataSource = myReader;
        this.dlGame.DataBind();
        myReader.Close();
    }

    private void GetCompanyPhone()
    {
        wan_Company myCompany = new wan_Company();
        SqlDataReader myReader = myCompany.GetCompanyPhone();
        if (myReader.Read())
        {
            this.labPhone.Text = myReader["CompanyPhone"].ToString();
        }
        myReader.Close();
    }

    /// 加入我们

    private void GetJoin()
    {
        wan_Join myJoin = new wan_Join();
        SqlDataReader myReader = myJoin.GetJoin();

        this.dlJoin.DataSource = myReader;
        this.dlJoin.DataBind();
        myReader.Close();
    }
    private void BindMessageSearch()
    {
        wan_Message myMessage = new wan_Message();
        SqlDataReader myReader = myMessage.GetMessageSearch();

        // ConvertdrTodt closes the reader itself, so there is no separate Close, and the grid
        // binds to the buffered table.
        DataTable mydt = SQLHelper.ConvertdrTodt(myReader);

        this.grvSearch.DataSource = mydt.DefaultView;
        this.grvSearch.DataBind();
    }

    /// 截取字符串
    ///字符串
    protected string PartSubString(string s)
    {
        // "abcdefghijkl" (12 characters) becomes "abcdefghij..."; a string of 10 or fewer is
        // returned unchanged.
        if (s.Length > 10)
        {
            return s.Substring(0, 10) + "...";
        }
        else
        {
            return s;
        }
    }

    private void BindddlGame()
    {
        wan_Game myGame = new wan_Game();
        SqlDataReader myReader = myGame.GetGame();

        this.ddlGame.DataTextField = "GameName";
        this.ddlGame.DataValueField = "GameID";
        this.ddlGame.DataSource = myReader;
        this.ddlGame.DataBind();
        myReader.Close();
        // The placeholder goes in after DataBind at index 0 with value "0", and btnPublish_Click
        // rejects index 0.
        this.ddlGame.Items.Insert(0, new ListItem("选择游戏类型", "0"));
    }
    /// 立即发布需求

    protected void btnPublish_Click(object sender, EventArgs e)
    {
        // Any empty field, or the placeholder game, sends the user to the message page with code
        // 3.
        if (txtMessageQQ.Text == "" || txtMessagePhone.Text == "" || txtMessageOrder.Text == "" || ddlGame.SelectedIndex == 0)
        {
            Response.Redirect("~/Error/Msg.aspx?ErrorUrl=3");
        }
        else
        {
            wan_Message myMessage = new wan_Message();
            try
            {
                myMessage.AddMessage(this.ddlGameLine.SelectedValue,int.Parse(this.ddlGame.SelectedValue), txtMessageQQ.Text, txtMessagePhone.Text, txtMessageOrder.Text);
                this.BindMessageSearch();
                txtMessageQQ.Text = "";
                txtMessagePhone.Text = "";
                txtMessageOrder.Text = "";
                // Response.Redirect ends the response by throwing ThreadAbortException, which the
                // SqlException clause below does not catch.
                Response.Redirect("~/Error/Msg.aspx?ErrorUrl=4");
            }
            catch (SqlException)
            {
                // Only database errors are turned into the code 3 message, and other exceptions
                // propagate.
                Response.Redirect("~/Error/Msg.aspx?ErrorUrl=3");
            }
        }
    }

    /// 搜索

    protected void lbSearch_Click(object sender, EventArgs e)
    {
        // A redirect here ends the request, so the checks below run only when a search type and
        // text are given.
        if (this.ddlSearch.SelectedIndex == 0 || txtSearchOrder.Text == "")
        {
            Response.Redirect("~/Error/Msg.aspx?ErrorUrl=6");

        }
        //订单号
        if (this.ddlSearch.SelectedIndex == 1)
        {
            // Index 1 searches by order number and index 2 by QQ.
            Response.Redirect("GameSearch.aspx?BusinessID=" + this.txtSearchOrder.Text);

        }
        //QQ号码
        if (this.ddlSearch.SelectedIndex == 2)
        {
            Response.Redirect("GameSearch.aspx?QQ=" + this.txtSearchOrder.Text);
        }
    }

    /// 绑定订单

    private void BindOrder()
    {
        wan_Business myBusiness = new wan_Business();
        SqlDataReader myReader = myBusiness.GetBusiness();

        DataTable mydt = SQLHelper.ConvertdrTodt(myReader);

        this.grdOrder.DataSource = mydt.DefaultView;
        this.grdOrder.DataBind();
    }

    /// 显示new.gif

    protected string Date(DateTime dt)
    {
        string str = "";
        DateTime dtNow = DateTime.Now;//当前日期
        // Subtracts dt from today at midnight. If today is the 10th and dt is the 7th at 15:00, ts
        // is 2 days 9 hours, Days is 2, and the icon shows. A dt of the 6th at 00:00 gives 4 days
        // and no icon. A future dt gives negative days, which also shows the icon.
        TimeSpan ts = DateTime.Parse(dtNow.Date.ToShortDateString()) - DateTime.Parse(dt.ToString());

        int dys = ts.Days;
        //3天之内的就显示new.gif
        if (dys <= 3)
        {
            str = "<img border='0' src='App_Themes/Win/Images/new.gif'/>";
        }
        return str;
    }

    /// 绑定客服QQ

    private void BindCustomQQ()
    {
        Users myUsers = new Users();
        SqlDataReader myReader = myUsers.GetCustomQQ();

        dlQQ.DataSource = myReader;
        dlQQ.DataBind();
        myReader.Close();
    }

    /// 鼠标移动事件

    protected void grdOrder_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        if (e.Row.RowType == DataControlRowType.DataRow)
        {
            // onmouseover saves the row's background in the script variable currentcolor, and
            // onmouseout restores it.
            e.Row.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#E4E4E4',this.style.fontWeight='';");
            e.Row.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor,this.style.fontWeight='';");

            DataRowView myView = (DataRowView)e.Row.DataItem;
            Literal litTime = (Literal)e.Row.FindControl("litTime");

            #region 代练状态

            Literal litState = (Literal)e.Row.FindControl("litState");

            // GameTask must start with the day count before "天等级", so "7天等级" gives index 1 and 7
            // days. Without that text, IndexOf returns -1 and Substring throws.
            int tianIndex = myView["GameTask"].ToString().IndexOf("天等级");
            int nDaysSum = int.Parse(myView["GameTask"].ToString().Substring(0, tianIndex));


            int nDelayDay = int.Parse(myView["DelayTime"].ToString());
            // Seven task days plus a DelayTime of 2 gives 9, so dt is GameStart plus 9 days.
            int nSumDays = nDaysSum + nDelayDay;

            DateTime dt = Convert.ToDateTime(myView["GameStart"].ToString()).AddDays(nSumDays);

            // A start in the future shows "已受理". Once started, State 1 shows "已完成", while State 0
            // before dt shows "代练中". State 0 after dt, or any other State, leaves litState
            // unchanged.
            if (Convert.ToDateTime(myView["GameStart"].ToString()) <= System.DateTime.Now)
            {
                if (int.Parse(myView["State"].ToString()) == 0)		//0进行中, 1已结单)
                {

                    if (dt > System.DateTime.Now)
                    {

                        litState.Text = "<span style='color:#009900'>代练中</span>";

                    }

                }
                else if (int.Parse(myView["State"].ToString()) == 1)	//0进行中, 1已结单)
                {
                    litState.Text = "<span style='color:#0000FF'>已完成</span>";
                }
            }
            else
            {
                litState.Text = "已受理";
            }

            #endregion
        }
    }

    /// 鼠标移动

    protected void grvSearch_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        if (e.Row.RowType == DataControlRowType.DataRow)
        {
            e.Row.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#E4E4E4',this.style.fontWeight='';");
            e.Row.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor,this.style.fontWeight='';");

        }
    }
    /// <summary>
    /// ShowBank1 to ShowBank3 differ only in the number passed to GetBankShow and the labels
    /// filled. A missing row leaves the labels unchanged.
    /// </summary>
    private void ShowBank1()
    {
        wan_Business myBusiness = new wan_Business();
        SqlDataReader myReader = myBusiness.GetBankShow(1);
        if (myReader.Read())
        {
            labBankName1.Text = myReader["PayMentName"].ToString();
            labBank1.Text = myReader["PayMentDetail"].ToString();
        }
        myReader.Close();
    }

    private void ShowBank2()
    {
        wan_Business myBusiness = new wan_Business();
        SqlDataReader myReader = myBusiness.GetBankShow(2);
        if (myReader.Read())
        {
            labBankName2.Text = myReader["PayMentName"].ToString();
            labBank2.Text = myReader["PayMentDetail"].ToString();
        }
        myReader.Close();
    }

    private void ShowBank3()
    {
        wan_Business myBusiness = new wan_Business();
        SqlDataReader myReader = myBusiness.GetBankShow(3);
        if (myReader.Read())
        {
            labBankName3.Text = myReader["PayMentName"].ToString();
            labBank3.Text = myReader["PayMentDetail"].ToString();
        }
        myReader.Close();
    }
}
