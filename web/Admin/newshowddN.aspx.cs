/*
 * Lists wan_Business orders with ShengHe=1, joined with wan_Practice and wan_Game, so an admin can
 * page through them, search, delete, batch-change State and record a settlement payment. The list
 * query lives in Session["str"]: Page_Load sets it from the PracticeID query string and
 * ChaXun_Click replaces it. Every other handler rebinds GridView1 through GridView_BindPage with
 * that same text, then calls GridViewPiLiang to keep the batch buttons in step.
 * GridView1_RowDataBound turns each row's dates and flags into progress and settlement labels, and
 * jisuandingdan_Click writes a wan_Pay row and marks the order settled.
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

public partial class Admin_newshowddN : System.Web.UI.Page
{
    AdminSite Admin_SQL = new AdminSite();
    string str = "";

    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite UserSql = new UserSite();
        // When admin_NoTop(false) returns true, nothing is bound and this request does not set
        // Session["str"].
        if (UserSql.admin_NoTop(false) == true)
        {
            return;
        }
        if (!Page.IsPostBack)
        {
            int practiceid = 0;
            // A missing or non-numeric PracticeID becomes 0, which gives a query for PracticeID 0.
            int.TryParse(Request.QueryString["PracticeID"], out practiceid);
            // The query is kept in session, not in a field, because fields start over on each
            // request while every postback handler needs this text; if it was never set, ToString
            // on it throws.
            Session["str"] = "select BusinessID,GameTask,DelayTime,wan_Practice.PracticeID,wan_Practice.PracticeName,wan_Game.GameName,wan_Business.CreateTime,wan_Business.State,JieSuan,GameStart from wan_Business,wan_Practice,wan_Game where wan_Business.PracticeID=wan_Practice.PracticeID and wan_Game.GameID=wan_Business.GameID and ShengHe=1 and wan_Business.PracticeID=" + practiceid.ToString() + " order by wan_Business.BusinessID desc";//输入要询问的SQL语句。
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();

            str = "select BankID,BankName from wan_Bank";
            SqlDataReader dr = Admin_SQL.Data_Reader(str);
            while (dr.Read())
            {
                FangShi.Items.Add(new ListItem(dr[1].ToString(), dr[0].ToString()));
            }
            dr.Close();
            // Defaults for the settlement form: an amount of 00.00 and today's date as yyyy-MM-dd.
            JinE.Text = "00.00";
            RiQi.Text = DateTime.Now.ToString("yyyy-MM-dd");
        }
    }

    //首页:
    protected void FistPage_Click(object sender, EventArgs e)
    {
        GridView1.PageIndex = 0;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }

    //上一页:
    protected void PrevPage_Click(object sender, EventArgs e)
    {
        // On the first page, Previous does nothing, so PageIndex never goes below 0.
        if (GridView1.PageIndex > 0)
        {
            GridView1.PageIndex = GridView1.PageIndex - 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
        }
    }

    //下一页:
    protected void NextPage_Click(object sender, EventArgs e)
    {
        // On the last page, Next does nothing and no rebinding happens.
        if (GridView1.PageIndex < (GridView1.PageCount - 1))
        {
            GridView1.PageIndex = GridView1.PageIndex + 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
        }
    }

    //尾页:
    protected void LastPage_Click(object sender, EventArgs e)
    {
        GridView1.PageIndex = GridView1.PageCount - 1;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }

    //跳页代码:
    protected void GoToPage_Click(object sender, EventArgs e)
    {
        int page = 0;
        // Worked cases: text IsNumeric rejects goes to page 1, 0 or a negative number is raised to
        // 1, and 99 with 5 pages is lowered to 5; the 1-based page then becomes a 0-based
        // PageIndex.
        if (Admin_SQL.IsNumeric(FreePage.Text) == false)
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
        else if (page > GridView1.PageCount)
        {
            page = GridView1.PageCount;
        }

        GridView1.PageIndex = page - 1;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }

    protected void GridView1_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        if (e.CommandName == "Delet")
        {
            int businessId = 0;
            // A CommandArgument that does not parse becomes 0, so the delete then targets
            // BusinessID 0.
            int.TryParse(e.CommandArgument.ToString(), out businessId);
            str = "delete wan_Business where BusinessID=" + businessId.ToString();
            Admin_SQL.SQL_Execute(str);

            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
        }
        if (e.CommandName == "KanZiLiao")
        {
            string id = e.CommandArgument.ToString();
            Response.Redirect("dlddshowN.aspx?BusinessID=" + id);
        }
    }
    protected void BatchDele_Click(object sender, EventArgs e)
    {
        StringBuilder SelectID = new StringBuilder();
        // The returned text is placed inside IN (...), so it has to read as a comma-separated list
        // of ids.
        SelectID = Admin_SQL.SumRecordID(GridView1, "xuanze", "KanZiLiao");
        str = "delete wan_Business where BusinessID in (" + SelectID.ToString() + ")";
        Admin_SQL.SQL_Execute(str);

        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    protected void GridViewPiLiang()
    {
        // The three batch buttons are turned off whenever the current page shows no rows.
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
            DataRowView rowView = (DataRowView)e.Row.DataItem;
            Literal JieSuanState = (Literal)e.Row.FindControl("JieSuanState");
            Literal JinDuState = (Literal)e.Row.FindControl("JinDuState");
            // Orders whose GameStart is still in the future only show 已受理; progress is worked out
            // only once that time has passed.
            if (Convert.ToDateTime(rowView["GameStart"].ToString()) <= DateTime.Now)
            {
                //受理人接单完成时间      接单时间加上接单开始时间 距离现在时间比较。
                if (int.Parse(rowView["State"].ToString()) == 0)
                {
                    #region 进度计算
                    // GameTask must start with a day count followed by 天等级: for a value beginning
                    // 7天等级, IndexOf gives 1 and the count is 7; without that marker IndexOf
                    // returns -1 and Substring throws.
                    int iIndex = rowView["GameTask"].ToString().IndexOf("天等级");
                    int days = int.Parse(rowView["GameTask"].ToString().Substring(0, iIndex));
                    int delay = int.Parse(rowView["DelayTime"].ToString());
                    // Worked example: 7 days plus a DelayTime of 2 gives 9, so the row shows in
                    // progress until GameStart plus 9 days and overdue after that.
                    int ToDay = days + delay;
                    DateTime Finish = Convert.ToDateTime(rowView["GameStart"].ToString()).AddDays(ToDay);
                    if (Finish > DateTime.Now)
                    {
                        JinDuState.Text = "<span style='color:#009900'>代练中</span>";
                    }
                    else
                    {
                        JinDuState.Text = "<span style='color:#FF0000'>超时未完成</span>";
                    }
                    #endregion
                }
                else if (int.Parse(rowView["State"].ToString()) == 1)
                {
                    JinDuState.Text = "<span style='color:#0000FF'>已完成</span>";
                }

            }
            else
            {
                JinDuState.Text = "已受理";
            }
            if (int.Parse(rowView["JieSuan"].ToString()) == 0)
            {
                // An unsettled row gets a clickable span whose id is its BusinessID, passed to the
                // client-side GetID and show calls; settled rows get plain text.
                JieSuanState.Text = "<span id='" + rowView["BusinessID"].ToString() + "' style='cursor:hand' onclick=GetID(this.id),show() title='点击进行结算'>未结算</span>";
            }
            else
            {
                JieSuanState.Text = "<span  style='color:#0099CC'>已结算</span>";
            }
            
        }
    }

    protected void BatchOver_Click(object sender, EventArgs e)
    {
 
        // State=1 makes RowDataBound show the selected orders as completed.
        str = "update wan_Business set State=1 where BusinessID in (" + Admin_SQL.SumRecordID(GridView1, "xuanze", "KanZiLiao").ToString() + ")";
        Admin_SQL.SQL_Execute(str);
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    protected void BatchIng_Click(object sender, EventArgs e)
    {

        // State=0 sends the selected orders back to the date-based progress check in RowDataBound.
        str = "update wan_Business set State=0 where BusinessID in (" + Admin_SQL.SumRecordID(GridView1, "xuanze", "KanZiLiao").ToString() + ")";
        Admin_SQL.SQL_Execute(str);
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    protected void ChaXun_Click(object sender, EventArgs e)
    {
        // XChoose picks the filter: 1 matches PracticeID, 2 runs a LIKE on PracticeName, 3 matches
        // BusinessID. For 1 and 3, a keyword that is not a number becomes 0. Any other value
        // leaves Session["str"] unchanged, so the previous list is rebound, and a non-numeric
        // value makes int.Parse throw.
        string xz = XChoose.SelectedValue;
        string guanjianzi = Admin_SQL.FiltChar(GuanJianZi.Text.Trim());
        int bianhao = 0;
        int.TryParse(guanjianzi, out bianhao);
        switch (int.Parse(xz))
        {
            case 1:
                Session["str"] = "select BusinessID,GameTask,DelayTime,wan_Practice.PracticeID,wan_Practice.PracticeName,wan_Game.GameName,wan_Business.CreateTime,wan_Business.State,JieSuan,GameStart from wan_Business,wan_Practice,wan_Game where wan_Business.PracticeID=wan_Practice.PracticeID and wan_Game.GameID=wan_Business.GameID and ShengHe=1 and wan_Practice.PracticeID=" + bianhao.ToString();//输入要询问的SQL语句。
                break;
            case 2:
                Session["str"] = "select BusinessID,GameTask,DelayTime,wan_Practice.PracticeID,wan_Practice.PracticeName,wan_Game.GameName,wan_Business.CreateTime,wan_Business.State,JieSuan,GameStart from wan_Business,wan_Practice,wan_Game where wan_Business.PracticeID=wan_Practice.PracticeID and wan_Game.GameID=wan_Business.GameID and ShengHe=1 and  wan_Practice.PracticeName like '%" + guanjianzi + "%' order by wan_Business.BusinessID desc";//输入要询问的SQL语句。
                break;
            case 3:
                Session["str"] = "select BusinessID,GameTask,DelayTime,wan_Practice.PracticeID,wan_Practice.PracticeName,wan_Game.GameName,wan_Business.CreateTime,wan_Business.State,JieSuan,GameStart from wan_Business,wan_Practice,wan_Game where wan_Business.PracticeID=wan_Practice.PracticeID and wan_Game.GameID=wan_Business.GameID and ShengHe=1 and wan_Business.BusinessID=" + bianhao.ToString() + " order by wan_Business.BusinessID desc";//输入要询问的SQL语句。
                break;
        }
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    protected void jisuandingdan_Click(object sender, EventArgs e)
    {
        AdminSite AdminSql = new AdminSite();
        string DDD = Admin_SQL.FiltChar(DDID.Value.Trim());
        string fangshi = Admin_SQL.FiltChar(FangShi.SelectedValue);
        string jine = Admin_SQL.FiltChar(JinE.Text.Trim());
        string shijian = Admin_SQL.FiltChar(RiQi.Text.Trim());
        int ddid = 0;
        // The order id from DDID becomes 0 if it does not parse.
        int.TryParse(DDD, out ddid);

        //结算：先记汇款，记成功后才把订单设置为已结算
        str = "select PracticeName from wan_Business where BusinessID=" + ddid.ToString();
        // A second AdminSite instance reads the order's PracticeName, and that reader and instance
        // are closed before Admin_SQL runs the writes.
        SqlDataReader dr1 = AdminSql.Data_Reader(str);
        if (dr1.Read())
        {
            // The payer is the name GetName returns for the session UserID, and the payee is the
            // order's PracticeName; both have single quotes doubled so they stay inside their SQL
            // string literals.
            str = "insert wan_Pay (BusinessID,BankID,PayName,Money,PayToName,PayTime) values ('" + ddid.ToString() + "','" + fangshi + "','" + Admin_SQL.GetName(Session["UserID"].ToString()).Replace("'", "''") + "','" + jine + "','" + dr1[0].ToString().Replace("'", "''") + "','" + shijian + "')";
        }
        dr1.Close();
        AdminSql.Data_Close();
        Admin_SQL.SQL_Execute(str);

        //将订单的接算状态设置为已接算
        str = "update wan_Business set JieSuan=1 where BusinessID=" + ddid.ToString();
        // JieSuan=1 makes RowDataBound show the row as settled, without the clickable span.
        Admin_SQL.SQL_Execute(str);

        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
}
