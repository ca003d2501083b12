/*
 * Admin page that lists admin accounts joined with their roles in a paged grid and deletes
 * accounts one at a time or in a batch. The list query is stored in Session["str"] on the first
 * request. Every pager, delete and batch handler then rebinds the grid from that query through
 * GridView_BindPage and calls GridViewPiLiang to enable the batch delete button. Access needs
 * admin_NoTop to return false and AdminRole(4000) to pass.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Text;
using System.Web.UI.WebControls.Expressions;
using System.Data.SqlClient;

public partial class Admin_adminmian : System.Web.UI.Page
{
    /// <summary>
    /// Shared helper for every handler. Page_Load's local of the same name does only the role
    /// check, and binding goes through this field.
    /// </summary>
    private AdminSite Admin_SQL = new AdminSite();
    /// <summary>
    /// Holds the delete statement built by the row and batch handlers.
    /// </summary>
    private string str = "";
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite UserSite_ID = new UserSite();
        if (UserSite_ID.admin_NoTop(false))
        {
            return;
        }

        AdminSite Admin_SQL = new AdminSite();
        if (!Admin_SQL.AdminRole(4000))
        {
            Response.Redirect("Error.aspx");
            return;
        }

        if (!Page.IsPostBack)
        {
            // The query is kept in session so that postback handlers rebind with it. If the
            // session is lost, Session["str"] is null and their ToString calls throw.
            Session["str"] = "select * from wan_Admin,wan_Role where wan_Admin.RoleID=wan_Role.RoleID order by UserID desc";
            this.Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
        }
    }
    protected void FistPage_Click(object sender, EventArgs e)
    {
        GridView1.PageIndex = 0;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    protected void PrevPage_Click(object sender, EventArgs e)
    {
        // Stops the index from dropping below 0 on the first page.
        if (GridView1.PageIndex > 0)
        {
            GridView1.PageIndex = GridView1.PageIndex - 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
        }
    }
    protected void NextPage_Click(object sender, EventArgs e)
    {
        // PageCount - 1 is the last valid index, so with 5 pages the index stops at 4.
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
        // The input is a 1-based page number clamped to 1..PageCount. For example, "abc" becomes
        // 1, "0" becomes 1, and "9" with 5 pages becomes 5, which gives index 4.
        int initialPageNumber = 0;
        if (Admin_SQL.IsNumeric(FreePage.Text) == false)
        {
            initialPageNumber = 1;
        }
        else
        {
            initialPageNumber = Int32.Parse(FreePage.Text);
        }
        if (initialPageNumber < 1)
        {
            initialPageNumber = 1;
        }
        else if (initialPageNumber > GridView1.PageCount)
        {
            initialPageNumber = GridView1.PageCount;
        }
        GridView1.PageIndex = initialPageNumber - 1;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    protected void GridView1_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        if (e.CommandName == "Delet")
        {
            // int.Parse turns the argument into an integer before it is joined into the statement.
            // A non-numeric value throws before any SQL runs.
            string theValue = e.CommandArgument.ToString();
            str = "delete wan_Admin where UserID=" + int.Parse(theValue);
            Admin_SQL.SQL_Execute(str);
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            GridViewPiLiang();
        }
    }
    protected void BatchDele_Click(object sender, EventArgs e)
    {
        StringBuilder arr = new StringBuilder();
        // SumRecordID builds the text that goes inside the IN list from the grid, the xuanze check
        // boxes and the Delet controls.
        arr = Admin_SQL.SumRecordID(GridView1, "xuanze", "Delet");
        str = "delete wan_Admin where UserID in (" + arr.ToString() + ")";
        Admin_SQL.SQL_Execute(str);
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        GridViewPiLiang();
    }
    protected void GridViewPiLiang()
    {
        // Rows counts only the rows on the current page, so the button is disabled when that page
        // shows nothing.
        if (GridView1.Rows.Count < 1)
        {
            BatchDele.Enabled = false;
        }
        else
        {
            BatchDele.Enabled = true;
        }
    }
    protected void GridView1_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        if (e.Row.RowType == DataControlRowType.DataRow)
        {
            //获取绑定到每行上的数据源   
            DataRowView drv = (DataRowView)e.Row.DataItem;
            CheckBox xuanze = (CheckBox)e.Row.FindControl("xuanze");
            LinkButton Delet = (LinkButton)e.Row.FindControl("Delet");
            // The account named admin cannot be selected or deleted from the grid because its
            // check box and delete link are disabled.
            if (drv["UserName"].ToString() == "admin")
            {
                xuanze.Enabled = false;
                Delet.Enabled = false;
            }
            else
            {
                // If the user cancels the confirm dialog, it returns false and the delete postback
                // does not happen.
                Delet.Attributes.Add("onclick", "return confirm('删除后数据将不能恢复，您确定删除吗？')");
            }
        }
    }
}
