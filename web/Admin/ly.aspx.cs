/*
 * Lists wan_LeaveWord messages in GridView1 with paging, filtering, and single or batch delete.
 * The current SQL is kept in Session["str"] and a heading in Session["tishi"]. The first request
 * sets them to all messages, and the filter buttons replace them. Every action rebinds through
 * GridView_BindPage with that stored query and the pager controls, then calls GridViewPiLiang to
 * show the heading and enable batch delete only when rows are shown. GridView1_RowDataBound turns
 * the numeric ToWho, IsReply and State columns into links and labels.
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

public partial class Admin_ly : System.Web.UI.Page
{
    /// <summary>
    /// The query, delete and paging handlers all share this instance.
    /// </summary>
    AdminSite Admin_SQL = new AdminSite();
    /// <summary>
    /// The handlers build their SQL text in this buffer.
    /// </summary>
    string str = "";

    #region 页面加载
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite User = new UserSite();
        if (User.admin_NoTop(false))
        {
            return;
        }
        AdminSite adm = new AdminSite();
        if (!adm.AdminRole(3004))
        {
            Response.Redirect("Error.aspx");
            return;
        }
        if (!Page.IsPostBack)
        {
            // Session values belong to the user's session, not to the page, so a second window in
            // the same session shares the filter and heading.
            Session["tishi"] = "留言管理首页";
            Session["str"] = "select * from wan_LeaveWord order by LeaveTime desc";
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
        }
        
    }
    #endregion

    #region 排列
    protected void GridViewPiLiang()
    {
        TiShi.Text = Session["tishi"].ToString();
        // Rows.Count counts only the rows on the current page, so the button is off when that page
        // is empty.
        if (GridView1.Rows.Count < 1)
        {
            BatchDele.Enabled = false;
        }
        else
        {
            BatchDele.Enabled = true;
        }
    }
    #endregion

    #region
    /// <summary>
    /// This runs for each bound row. The data item is a DataRowView, so the columns are read by
    /// name.
    /// </summary>
    protected void GridView1_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        if (e.Row.RowType == DataControlRowType.DataRow)
        {
            Literal lToWho = (Literal)e.Row.FindControl("ToWho");
            Literal lWhoTo = (Literal)e.Row.FindControl("WhoTo");
            Literal IsYorN = (Literal)e.Row.FindControl("YN");
            Literal IsRead = (Literal)e.Row.FindControl("yuedu");
            DataRowView provider = (DataRowView)e.Row.DataItem;
            AdminSite adm = new AdminSite();
            // For ToWho 0, the sender's UserID is looked up in wan_Practice. If a row exists, the
            // sender shows as a link to its DLPage with the name HTML-encoded; otherwise the
            // sender shows as the name GetName returns. The recipient is shown as site customer
            // service.
            if (int.Parse(provider["ToWho"].ToString().Trim()) == 0)
            {
                str = "select PracticeID,PracticeName from wan_Practice where UserID=" + provider["UserID"].ToString().Trim();
                SqlDataReader sdr = adm.Data_Reader(str);
                if (sdr.Read())
                {
                    lToWho.Text = "<a href='../DLPage.aspx?ID=" + sdr[0].ToString() + "' target='_blank'>" + HttpUtility.HtmlEncode(sdr[1].ToString()) + "</a>";
                }
                else
                {
                    lToWho.Text = new AdminSite().GetName(provider["UserID"].ToString().Trim());
                }
                sdr.Close();
                adm.Data_Close();
                lWhoTo.Text = "网站客服";
            }
            else if (int.Parse(provider["ToWho"].ToString().Trim()) == 1)
            {
                // For ToWho 1, the sender links to AdminList in the "right" frame, and the
                // recipient is shown as 代练吧.
                lToWho.Text = "<a href='AdminList.aspx?ID=" + provider["UserID"].ToString().Trim() + "' target='right'>" + adm.GetName(provider["UserID"].ToString().Trim()) + "</a>";
                lWhoTo.Text = "代练吧";
            }
            // IsReply and State are written only for the values 0 or 1. Any other value leaves the
            // literal unchanged.
            if (int.Parse(provider["IsReply"].ToString()) == 0)
            {
                IsYorN.Text = "<span style='color: #0000FF'>NO</span>";
            }
            else if (int.Parse(provider["IsReply"].ToString()) == 1)
            {
                IsYorN.Text = "<span style='color: #FF0000'>YES</span>";
            }
            if (int.Parse(provider["State"].ToString()) == 0)
            {
                IsRead.Text = "<span style='color: #0000FF'>否</span>";
            }
            else if (int.Parse(provider["State"].ToString()) == 1)
            {
                IsRead.Text = "<span style='color: #FF0000'>是</span>";
            }
         }
    }
    #endregion

    #region 数据操作
    protected void GridView1_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        if (e.CommandName == "Delet")
        {
            string CID = e.CommandArgument.ToString();
            // int.Parse makes a non-numeric argument throw before any SQL runs. The grid is then
            // rebound with the stored filter, so the deleted row disappears.
            str = "delete wan_LeaveWord where LeaveID=" + int.Parse(CID).ToString();
            Admin_SQL.SQL_Execute(str);
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
        }
    }

    protected void BatchDele_Click(object sender, EventArgs e)
    {
        System.Text.StringBuilder sb = new System.Text.StringBuilder();
        // SumRecordID receives the grid and the names "xuanze" and "Delet". Its result goes
        // directly inside IN (...), so it must be a comma-separated list of LeaveID values for the
        // statement to parse.
        sb = Admin_SQL.SumRecordID(GridView1, "xuanze", "Delet");
        str = "delete wan_LeaveWord where LeaveID in (" + sb.ToString() + ")";
        Admin_SQL.SQL_Execute(str);
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();

    }
    #endregion

    #region  -------==分页控制==-------
    /*----------------分页控制开始----------------*/

    protected void FistPage_Click(object sender, EventArgs e)
    {
        // Each pager handler changes PageIndex and rebinds with the stored query, so paging stays
        // inside the current filter.
        GridView1.PageIndex = 0;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    protected void PrevPage_Click(object sender, EventArgs e)
    {
        // The index never drops below 0, so a click on the first page does nothing.
        if (GridView1.PageIndex > 0)
        {
            GridView1.PageIndex = GridView1.PageIndex - 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
        }
    }
    protected void NextPage_Click(object sender, EventArgs e)
    {
        // In the same way, this stops at the last page, whose index is PageCount - 1.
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
        // Text that IsNumeric rejects means page 1. Numbers are clamped to 1..PageCount and turned
        // into a 0-based index, so "7" with 5 pages shows index 4 and "0" shows index 0.
        int i = 0;
        if (!Admin_SQL.IsNumeric(FreePage.Text))
        {
            i = 1;
        }
        else
        {
            i = int.Parse(FreePage.Text);
        }
        if (i < 1)
        {
            i = 1;
        }
        else if (i > GridView1.PageCount)
        {
            i = GridView1.PageCount;
        }
        GridView1.PageIndex = i - 1;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    /*----------------分页控制结束----------------*/
    #endregion

    #region 留言分类查看
    //点击未读了
    protected void WeiDu_Click(object sender, EventArgs e)
    {
        // Each filter replaces the stored query and heading, so later paging and deletes stay
        // inside it.
        Session["tishi"] = "网站未读留言";
        Session["str"] = "select * from wan_LeaveWord where ToWho=1 and State=0 order by LeaveTime desc";
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    //未读没回复
    protected void WeiHuiFu_Click(object sender, EventArgs e)
    {
        Session["tishi"] = "网站未回复留言";
        // Unlike the unread filter, this one ignores State and selects ToWho 1 rows that have
        // IsReply 0.
        Session["str"] = "select * from wan_LeaveWord where ToWho=1 and IsReply=0 order by LeaveTime desc";
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    //代练吧留言
    protected void LinkButton1_Click(object sender, EventArgs e)
    {
        Session["tishi"] = "代练吧留言";
        Session["str"] = "select * from wan_LeaveWord where ToWho=0 order by LeaveTime desc";
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    #endregion
}
