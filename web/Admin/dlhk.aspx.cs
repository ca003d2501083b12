/*
 * Admin page for viewing and deleting payment records (wan_Pay joined to wan_Bank) with paging.
 * The current query is kept in Session["str"]. Page_Load sets the default list, newest PayTime
 * first, and ChaXun_Click replaces it with a filtered one. Each delete and paging handler rebinds
 * through GridView_BindPage using that stored query and the same pager controls. After each bind,
 * GridViewPiLiang enables batch delete only when the grid shows rows. Access requires the admin
 * gate and permission 3003.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;
using System.Text;

public partial class Admin_dlhk : System.Web.UI.Page
{
    AdminSite Admin_SQL = new AdminSite();
    /// <summary>
    /// Holds the last delete statement built before it is passed to SQL_Execute.
    /// </summary>
    string str = "";
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite us=new UserSite();
        if (us.admin_NoTop(false))
        {
            return;
        }
        AdminSite AdminAccess = new AdminSite();//取得操作权限，检查当前用户是否有权限组
        if (!AdminAccess.AdminRole(3003))
        {
            // Users without permission go to Error.aspx, and the else branch keeps the list from
            // being built for them.
            Response.Redirect("Error.aspx");
        }
        else
        {
            if (!Page.IsPostBack)
            {
                // Storing the query in the session lets paging and deletes on later postbacks
                // rebind the same list until ChaXun_Click replaces it.
                Session["str"] = "select * from wan_Pay,wan_Bank where wan_Pay.BankID=wan_Bank.BankID order by PayTime desc";
                Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
                GridViewPiLiang();
            }
        }
    }
    protected void ChaXun_Click(object sender, EventArgs e)
    {
        string choose = XChoose.SelectedValue;
        string keyword = Admin_SQL.FiltChar(GuanJianZi.Text.Trim());
        long number = 0;
        // choose 1 filters by PracticeID, 2 by PracticeName containing the keyword, and 3 by
        // BusinessID. For 1 and 3, a keyword that is not a whole number leaves number at 0, so
        // "abc" searches for ID 0. Any other value keeps the previous query.
        switch (int.Parse(choose))
        {
            case 1:
                long.TryParse(keyword, out number);
                Session["str"] = "select * from wan_Pay,wan_Bank,wan_Business where wan_Pay.BankID=wan_Bank.BankID and wan_Business.BusinessID=wan_Pay.BusinessID and wan_Business.PracticeID=" + number.ToString() + " order by wan_Pay.PayID desc";
                break;
            case 2:
                // Single quotes are doubled so the keyword stays inside the SQL string literal.
                Session["str"] = "select * from wan_Pay,wan_Bank,wan_Business where wan_Pay.BankID=wan_Bank.BankID and wan_Business.BusinessID=wan_Pay.BusinessID and wan_Business.PracticeName like '%" + keyword.Replace("'", "''") + "%' order by wan_Pay.PayID desc";
                break;
            case 3:
                long.TryParse(keyword, out number);
                Session["str"] = "select * from wan_Pay,wan_Bank,wan_Business where wan_Pay.BankID=wan_Bank.BankID and wan_Business.BusinessID=wan_Pay.BusinessID and wan_Business.BusinessID=" + number.ToString() + " order by wan_Pay.PayID desc";
                break;
        }
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    //给批量按钮赋值
    protected void GridViewPiLiang()
    {
        // Rows.Count counts only the rows shown on the current page.
        if (GridView1.Rows.Count < 1)
        {
            BatchDele.Enabled = false;
        }
        else
        {
            BatchDele.Enabled = true;
        }
    }

    //单项操作
    protected void GridView1_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        //删除
        if (e.CommandName == "Delet")
        {
            int id = 0;
            // An argument that is not numeric leaves id at 0.
            int.TryParse(e.CommandArgument.ToString(), out id);
            str = "delete wan_Pay where PayID=" + id.ToString();
            Admin_SQL.SQL_Execute(str);
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
        }
    }

    //批量删除
    protected void BatchDele_Click(object sender, EventArgs e)
    {
        StringBuilder sb = new StringBuilder();
        sb = Admin_SQL.SumRecordID(GridView1, "xuanze", "Delet");
        // SumRecordID's result is placed inside the IN (...) list, so it has to be a
        // comma-separated list of PayIDs taken from the grid.
        str = "delete wan_Pay where PayID in (" + sb.ToString() + ")";
        Admin_SQL.SQL_Execute(str);
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();

    }

    //第一页
    protected void FistPage_Click(object sender, EventArgs e)
    {
        GridView1.PageIndex = 0;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    //上一页
    protected void PrevPage_Click(object sender, EventArgs e)
    {
        // On the first page the click does nothing, not even a rebind. NextPage_Click acts the
        // same way on the last page.
        if (GridView1.PageIndex > 0)
        {
            GridView1.PageIndex = GridView1.PageIndex - 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();

        }
    }
    //下一页
    protected void NextPage_Click(object sender, EventArgs e)
    {
        if (GridView1.PageIndex < GridView1.PageCount - 1)
        {
            GridView1.PageIndex = GridView1.PageIndex + 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();

        }
    }
    //尾页
    protected void LastPage_Click(object sender, EventArgs e)
    {
        GridView1.PageIndex = GridView1.PageCount - 1;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();

    }
    //转页
    protected void GoToPage_Click(object sender, EventArgs e)
    {
        int page = 0;
        // Input that is not numeric becomes page 1, and the page is then clamped to the range 1 to
        // PageCount. For example, 9 with 4 pages goes to page 4, which is index 3.
        if (!(Admin_SQL.IsNumeric(FreePage.Text)))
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
}
