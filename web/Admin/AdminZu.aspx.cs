/*
 * Lists the admin roles in wan_Role in a paged grid, shows how many wan_Admin rows use each role,
 * and deletes a role together with its admins. Page_Load returns early when admin_NoTop(false) is
 * true, and redirects to Error.aspx unless AdminRole(4001) passes. On the first load it stores the
 * list query in Session["str"]. Every pager handler and the delete command rebind from that string
 * through GridView_BindPage, passing the grid and all pager controls, so the query must be in the
 * session before any postback handler runs.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls.Expressions;
using System.Data.SqlClient;

public partial class Admin_AdminZu : System.Web.UI.Page
{
    /// <summary>
    /// Instance shared by the pager and row-command handlers to run statements and rebind the grid.
    /// </summary>
    private AdminSite Admin_SQL = new AdminSite();
    /// <summary>
    /// Holds the most recent delete or count statement built in RowCommand or RowDataBound.
    /// </summary>
    private string str="";
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite UserSite_ID = new UserSite();
        if (UserSite_ID.admin_NoTop(false))
        {
            return;
        }

        AdminSite Admin_SQL = new AdminSite();
        if (!Admin_SQL.AdminRole(4001))
        {
            Response.Redirect("Error.aspx");
            return;
        }

        if (!Page.IsPostBack)
        {
            // Newest roles come first. Postbacks reuse this text rather than rebuild it, and the
            // message page writes the same session key, so its first load replaces this query.
            Session["str"] = "select * from wan_Role order by RoleID desc";
            this.Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }
    protected void FistPage_Click(object sender, EventArgs e)
    {
        GridView1.PageIndex = 0;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    protected void PrevPage_Click(object sender, EventArgs e)
    {
        // On the first page the click does nothing and nothing is rebound.
        if (GridView1.PageIndex > 0)
        {
            GridView1.PageIndex = GridView1.PageIndex - 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }
    protected void NextPage_Click(object sender, EventArgs e)
    {
        // With PageCount 4 the indexes are 0 to 3, so a click at index 3 is ignored.
        if (GridView1.PageIndex < GridView1.PageCount - 1)
        {
            GridView1.PageIndex = GridView1.PageIndex + 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }
    protected void LastPage_Click(object sender, EventArgs e)
    {
        GridView1.PageIndex = GridView1.PageCount - 1;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    protected void GoToPage_Click(object sender, EventArgs e)
    {
        // Non-numeric input becomes page 1. The 1-based number is then clamped to 1..PageCount and
        // turned into a 0-based index: with 5 pages, "7" gives index 4, "0" gives index 0 and
        // "abc" gives index 0.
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
    }
    protected void GridView1_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        if (e.CommandName == "Delet")
        {
            // int.Parse keeps the statement numeric, and a non-numeric argument throws
            // FormatException before anything is deleted.
            string theValue = e.CommandArgument.ToString();
            str = "delete wan_Role where RoleID=" + int.Parse(theValue);
            Admin_SQL.SQL_Execute(str);

            // Admins in the deleted role are removed right after the role, so no wan_Admin row
            // keeps that RoleID.
            str = "delete wan_Admin where RoleID=" + int.Parse(theValue);
            Admin_SQL.SQL_Execute(str);

            // Rebinding from the stored query drops the deleted row from the current page.
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }
    protected void GridView1_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        // Header, footer and pager rows carry no DataItem, so only data rows are handled.
        if (e.Row.RowType == DataControlRowType.DataRow)
        {
            DataRowView drv = (DataRowView)e.Row.DataItem;
            Literal RenShu = (Literal)e.Row.FindControl("RenShu");
            LinkButton Delet = (LinkButton)e.Row.FindControl("Delet");
            AdminSite objSite = new AdminSite();
            // Each displayed row runs its own count query through a new AdminSite.
            str = "select UserID from wan_Admin where RoleID=" + drv["RoleID"].ToString();
            RenShu.Text = objSite.GetDataCount(str).ToString();
            // Role 1 cannot be deleted from this grid because its link is disabled. Every other
            // role gets a browser confirm, and declining it cancels the postback.
            if (int.Parse(drv["RoleID"].ToString()) == 1)
            {
                Delet.Enabled = false;
            }
            else
            {
                Delet.Attributes.Add("onclick", "return confirm('删除后数据将不能恢复，您确定删除吗？')");
            }
        }
    }    
}
