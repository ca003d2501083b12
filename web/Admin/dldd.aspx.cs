/*
 * Admin list of guarantee orders: wan_Business rows with ShengHe=1, joined to their practitioner
 * and game. The active list query lives in Session["str"] and its caption in Session["tishi"].
 * Filter and search buttons replace the query, and the paging, delete, batch and settlement
 * handlers rebind from it through GridView_BindPage. Each rebind is followed by GridViewPiLiang,
 * which refreshes the caption and the batch buttons. Row binding derives a progress label from
 * GameStart, GameTask and DelayTime, plus a settlement label. jisuandingdan_Click records a
 * payment in wan_Pay and then flags the order as settled.
 */
using System;
using System.Data;
using System.Text;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

public partial class Admin_dldd : System.Web.UI.Page
{
    /// <summary>
    /// One data helper per page instance, shared by every handler for queries, binding and the
    /// row-ID collection used by the batch actions.
    /// </summary>
    private AdminSite Admin_SQL = new AdminSite();
    string str = "";
    /// <summary>
    /// Nothing runs past the login check when admin_NoTop returns true. Without role 3002 the user
    /// is sent to Error.aspx.
    /// </summary>
    protected void Page_Load(object sender, EventArgs e)
    {
        //首先检查模块权限
        UserSite UserSite = new UserSite();
        if (UserSite.admin_NoTop(false))
        {
            return;
        }
        AdminSite auth = new AdminSite();
        if (!auth.AdminRole(3002))
        {
            Response.Redirect("Error.aspx");
            return;
        }
        if (!Page.IsPostBack)
        {
            // Both session keys must be set here, because every later postback rebinds from
            // Session["str"] and GridViewPiLiang reads Session["tishi"].
            Session["tishi"] = "担保单管理首页";
            Session["str"] = "select BusinessID,GameTask,DelayTime,wan_Practice.PracticeID,wan_Practice.PracticeName,wan_Game.GameName,wan_Business.CreateTime,wan_Business.State,JieSuan,GameStart from wan_Business,wan_Practice,wan_Game where wan_Business.PracticeID=wan_Practice.PracticeID and wan_Game.GameID=wan_Business.GameID and ShengHe=1 order by wan_Business.BusinessID desc";
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();

            //添加专款方式
            str = "select BankID,BankName from wan_Bank";
            // Fills the FangShi dropdown with BankName as the text and BankID as the value. The
            // settlement handler later reads that value as the bank of the payment.
            SqlDataReader dr = Admin_SQL.Data_Reader(str);
            while (dr.Read())
            {
                FangShi.Items.Add(new ListItem(dr[1].ToString(), dr[0].ToString()));
            }
            dr.Close();

            // Pre-fills the settlement form with a zero amount and today's date in yyyy-MM-dd
            // form.
            JinE.Text = "00.00";
            RiQi.Text = DateTime.Now.ToString("yyyy-MM-dd");
        }
    }
    #region 分页
    protected void FistPage_Click(object sender, EventArgs e)
    {
        GridView1.PageIndex = 0;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }

    protected void PrevPage_Click(object sender, EventArgs e)
    {
        // Previous and Next only move while the index stays within 0 to PageCount-1. Otherwise
        // they do nothing, not even a rebind.
        if (GridView1.PageIndex > 0)
        {
            GridView1.PageIndex = GridView1.PageIndex - 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
        }
    }

    protected void NextPage_Click(object sender, EventArgs e)
    {
        if (GridView1.PageIndex < GridView1.PageCount - 1)
        {
            GridView1.PageIndex = GridView1.PageIndex + 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
        }
    }

    protected void LastPage_Click(object sender, EventArgs e)
    {
        GridView1.PageIndex = GridView1.PageCount - 1;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }

    protected void GoToPage_Click(object sender, EventArgs e)
    {
        // A non-numeric entry becomes page 1. A value below 1 is clamped to 1 and one above
        // PageCount to PageCount, then it is made zero-based. For example, "7" with 5 pages gives
        // PageIndex 4, and "abc" gives 0.
        int gotopage = 0;
        if (!Admin_SQL.IsNumeric(FreePage.Text))
        {
            gotopage = 1;
        }
        else
        {
            gotopage = int.Parse(FreePage.Text);
        }
        if (gotopage < 1)
            gotopage = 1;
        else
        {
            if (gotopage > GridView1.PageCount)
                gotopage = GridView1.PageCount;
        }
        GridView1.PageIndex = gotopage - 1;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    #endregion

    protected void GridView1_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        // "Delet" removes the order whose BusinessID is the button's CommandArgument and rebinds
        // the current query. "KanZiLiao" opens dlddshowN.aspx for that order instead.
        if (e.CommandName == "Delet")
        {
            string BusinessID = e.CommandArgument.ToString();
            str = "delete wan_Business where BusinessID=" + BusinessID;
            Admin_SQL.SQL_Execute(str);
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
        }
        if (e.CommandName == "KanZiLiao")
        {
            string BusinessID = e.CommandArgument.ToString();
            Response.Redirect("dlddshowN.aspx?BusinessID=" + BusinessID);
        }
    }

    protected void BatchDele_Click(object sender, EventArgs e)//批量删除
    {
        StringBuilder sd = new StringBuilder();
        // The result of SumRecordID over the rows' xuanze and KanZiLiao controls is placed inside
        // IN (...). It is therefore expected to be a comma-separated list of BusinessIDs.
        sd = Admin_SQL.SumRecordID(GridView1, "xuanze", "KanZiLiao");

        str = "delete wan_Business where BusinessID in (" + sd.ToString() + ")";
        Admin_SQL.SQL_Execute(str);
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }

    /// <summary>
    /// Restores the caption from Session["tishi"]. The three batch buttons are enabled only when
    /// the current page shows at least one row.
    /// </summary>
    protected void GridViewPiLiang()
    {
        TiShi.Text = Session["tishi"].ToString();
        if (GridView1.Rows.Count < 1)
        {
            BatchDele.Enabled = false;
            BatchIng.Enabled = false;
            BatchOver.Enabled = false;
        }
        else
        {
            BatchDele.Enabled = true;
            BatchIng.Enabled = true;
            BatchOver.Enabled = true;
        }
    }

    protected void GridView1_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        if (e.Row.RowType == DataControlRowType.DataRow)
        {
            DataRowView drv = (DataRowView)e.Row.DataItem;

            Literal JieSuanState = (Literal)e.Row.FindControl("JieSuanState");
            Literal JinDuState = (Literal)e.Row.FindControl("JinDuState");
            // An order whose GameStart is still in the future shows 已受理. A started order with
            // State 0 is 代练中 until its deadline and 超时未完成 after it. State 1 shows 已完成.
            if (Convert.ToDateTime(drv["GameStart"].ToString()) <= System.DateTime.Now)
            {
                if (int.Parse(drv["State"].ToString()) == 0)//未完成
                {
                    // The day count is the number before "天等级" in GameTask. If the marker is
                    // missing, IndexOf gives -1 and Substring throws. For example, "10天等级…" with
                    // DelayTime 2 gives End = 12, so the deadline is GameStart plus 12 days.
                    int pos = drv["GameTask"].ToString().IndexOf("天等级");
                    int TianShu = int.Parse(drv["GameTask"].ToString().Substring(0, pos));
                    int DelayTime = int.Parse(drv["DelayTime"].ToString());
                    int End = TianShu + DelayTime;

                    DateTime endd = Convert.ToDateTime(drv["GameStart"].ToString()).AddDays(End);
                    if (endd > System.DateTime.Now)
                    {
                        JinDuState.Text = "<span style='color:#009900'>代练中</span>";
                    }
                    else
                    {
                        JinDuState.Text = "<span style='color:#FF0000'>超时未完成</span>";
                    }
                }
                if (int.Parse(drv["State"].ToString()) == 1)//已完成
                {
                    JinDuState.Text = "<span style='color:#0000FF'>已完成</span>";
                }
            }
            else
            {
                JinDuState.Text = "已受理";
            }
            //结算状态
            if (int.Parse(drv["JieSuan"].ToString()) == 0)
            {
                // An unsettled order renders a clickable span whose id is the BusinessID. The
                // onclick passes that id to GetID before calling show().
                JieSuanState.Text = "<span id='" + drv["BusinessID"].ToString() + "' style='cursor:hand' onclick=GetID(this.id),show() title='点击进行结算'>未结算</span>";
            }
            else
            {
                JieSuanState.Text = "<span style='color:#0099CC'>已结算</span>";
            }
        }
    }

    protected void BatchOver_Click(object sender, EventArgs e)//批量设置完成
    {
        // Sets State=1 on the checked rows. BatchIng_Click below does the same with State=0.
        str = "update wan_Business set State=1 where BusinessID in (" + Admin_SQL.SumRecordID(GridView1, "xuanze", "KanZiLiao").ToString() + ")";
        Admin_SQL.SQL_Execute(str);
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }

    protected void BatchIng_Click(object sender, EventArgs e)//批量设置未完成
    {
        str = "update wan_Business set State=0 where BusinessID in (" + Admin_SQL.SumRecordID(GridView1, "xuanze", "KanZiLiao").ToString() + ")";
        Admin_SQL.SQL_Execute(str);
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }

    #region 查询

    /// <summary>
    /// Each filter button replaces both the caption and the query. It adds one condition, JieSuan
    /// or State, to the base query, and the ordering stays newest BusinessID first.
    /// </summary>
    protected void JieSuanYes_Click(object sender, EventArgs e)//已结算
    {
        Session["tishi"] = "已结算担保单";
        Session["str"] = "select BusinessID,GameTask,DelayTime,wan_Practice.PracticeID,wan_Practice.PracticeName,wan_Game.GameName,wan_Business.CreateTime,wan_Business.State,JieSuan,GameStart from wan_Business,wan_Practice,wan_Game where wan_Business.PracticeID=wan_Practice.PracticeID and wan_Game.GameID=wan_Business.GameID and ShengHe=1 and JieSuan=1 order by wan_Business.BusinessID desc";
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }

    protected void JieSuanNo_Click(object sender, EventArgs e)//未结算
    {
        Session["tishi"] = "未结算担保单";
        Session["str"] = "select BusinessID,GameTask,DelayTime,wan_Practice.PracticeID,wan_Practice.PracticeName,wan_Game.GameName,wan_Business.CreateTime,wan_Business.State,JieSuan,GameStart from wan_Business,wan_Practice,wan_Game where wan_Business.PracticeID=wan_Practice.PracticeID and wan_Game.GameID=wan_Business.GameID and ShengHe=1 and JieSuan=0 order by wan_Business.BusinessID desc";
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }

    protected void WanChengYes_Click(object sender, EventArgs e)//已完成
    {
        Session["tishi"] = "已完成担保单";
        Session["str"] = "select BusinessID,GameTask,DelayTime,wan_Practice.PracticeID,wan_Practice.PracticeName,wan_Game.GameName,wan_Business.CreateTime,wan_Business.State,JieSuan,GameStart from wan_Business,wan_Practice,wan_Game where wan_Business.PracticeID=wan_Practice.PracticeID and wan_Game.GameID=wan_Business.GameID and ShengHe=1 and State=1 order by wan_Business.BusinessID desc";
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }

    protected void WanChengZhong_Click(object sender, EventArgs e)//未完成
    {
        Session["tishi"] = "未完成担保单";
        Session["str"] = "select BusinessID,GameTask,DelayTime,wan_Practice.PracticeID,wan_Practice.PracticeName,wan_Game.GameName,wan_Business.CreateTime,wan_Business.State,JieSuan,GameStart from wan_Business,wan_Practice,wan_Game where wan_Business.PracticeID=wan_Practice.PracticeID and wan_Game.GameID=wan_Business.GameID and ShengHe=1 and State=0 order by wan_Business.BusinessID desc";
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }

    protected void ChaXun_Click(object sender, EventArgs e)
    {
        // The search field depends on XChoose: 1 is the practitioner ID, 2 is part of the
        // practitioner name, and 3 is the order number. A non-numeric keyword leaves GuanJianID at
        // 0, so the ID searches then look for 0.
        string xuanze = XChoose.SelectedValue;
        string GuanJian = Admin_SQL.FiltChar(GuanJianZi.Text.Trim());//接收跟参数并过滤危险的字符
        int GuanJianID;
        int.TryParse(GuanJian, out GuanJianID);

        // int.Parse throws on a non-numeric choice. A number other than 1 to 3 keeps the previous
        // Session["str"], so the old list is rebound.
        switch (int.Parse(xuanze))
        {
            case 1://按照代练者ID查询
                Session["str"] = "select BusinessID,GameTask,DelayTime,wan_Practice.PracticeID,wan_Practice.PracticeName,wan_Game.GameName,wan_Business.CreateTime,wan_Business.State,JieSuan,GameStart from wan_Business,wan_Practice,wan_Game where wan_Business.PracticeID=wan_Practice.PracticeID and wan_Game.GameID=wan_Business.GameID and ShengHe=1 and wan_Practice.PracticeID=" + GuanJianID.ToString();
                break;
            case 2://按照代练者昵称查询
                Session["str"] = "select BusinessID,GameTask,DelayTime,wan_Practice.PracticeID,wan_Practice.PracticeName,wan_Game.GameName,wan_Business.CreateTime,wan_Business.State,JieSuan,GameStart from wan_Business,wan_Practice,wan_Game where wan_Business.PracticeID=wan_Practice.PracticeID and wan_Game.GameID=wan_Business.GameID and ShengHe=1 and  wan_Practice.PracticeName like '%" + GuanJian.Replace("'", "''") + "%' order by wan_Business.BusinessID desc";
                break;
            case 3://按照担保单号查询
                Session["str"] = "select BusinessID,GameTask,DelayTime,wan_Practice.PracticeID,wan_Practice.PracticeName,wan_Game.GameName,wan_Business.CreateTime,wan_Business.State,JieSuan,GameStart from wan_Business,wan_Practice,wan_Game where wan_Business.PracticeID=wan_Practice.PracticeID and wan_Game.GameID=wan_Business.GameID and ShengHe=1 and wan_Business.BusinessID=" + GuanJianID.ToString() + " order by wan_Business.BusinessID desc";
                break;
        }
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    #endregion

    #region //结算订单

    protected void jisuandingdan_Click(object sender, EventArgs e)
    {
        AdminSite mm = new AdminSite();
        // DDID is the hidden field carrying the order's BusinessID. It is parsed and turned back
        // into a string, so a non-numeric value becomes "0".
        string DDID = Admin_SQL.FiltChar(this.DDID.Value.Trim());
        int nDDID;
        int.TryParse(DDID, out nDDID);
        DDID = nDDID.ToString();
        string BankID = Admin_SQL.FiltChar(FangShi.SelectedValue);
        string Jine = Admin_SQL.FiltChar(JinE.Text.Trim()).Replace("'", "''");
        string RiQiQi = Admin_SQL.FiltChar(RiQi.Text.Trim()).Replace("'", "''");

        //先记汇款，记成功后才把订单设置为已结算
        str = "select PracticeName from wan_Business where BusinessID=" + DDID;
        // This reader runs on its own helper, mm, and is closed with mm.Data_Close before
        // Admin_SQL runs the writes.
        SqlDataReader dr = mm.Data_Reader(str);
        if (dr.Read())
            str = "insert wan_Pay (BusinessID,BankID,PayName,Money,PayToName,PayTime) values ('" + DDID + "','" + BankID.Replace("'", "''") + "','" + Admin_SQL.GetName(Session["UserID"].ToString()) + "','" + Jine + "','" + dr[0].ToString().Replace("'", "''") + "','" + RiQiQi + "')";
        dr.Close();
        mm.Data_Close();

        Admin_SQL.SQL_Execute(str);

        // Sets the settled flag on the same BusinessID. The rebind then shows the row's label as
        // 已结算.
        str = "update wan_Business set JieSuan=1 where BusinessID=" + DDID;
        Admin_SQL.SQL_Execute(str);
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    #endregion
}
