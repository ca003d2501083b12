/*
 * Lists wang_Style rows in a paged GridView and lets an admin delete a row or make it the default.
 * Access requires admin_NoTop(false) to return false and AdminRole(5000) to pass; otherwise the
 * page returns or redirects. The list query is kept in Session["str"], and each handler rebinds
 * through GridView_BindPage with that string and the pager controls, so whatever PageIndex is set
 * just before the call picks the page shown. Deleting refuses the default row and removes its
 * picture file before the row. Setting a default clears the flag everywhere, then sets it on one
 * row.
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
using System.IO;

public partial class Admin_mb : System.Web.UI.Page
{
    /// <summary>
    /// Scratch holder for the query text of whichever handler is running.
    /// </summary>
    private string str = "";
    /// <summary>
    /// ASP.NET creates a new page instance for each request, so this AdminSite is shared only by
    /// the handlers of one request.
    /// </summary>
    private AdminSite Admin_SQL = new AdminSite();
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite user = new UserSite();
        if (user.admin_NoTop(false))
        { return; }

        AdminSite auth = new AdminSite();
        if (!auth.AdminRole(5000))
        {
            Response.Redirect("Error.aspx");
            return;
        }

        if (!Page.IsPostBack)
        {
            // The paging handlers rebuild the grid from this session value on postbacks. Other
            // admin pages in this document also write Session["str"], so opening one of them in
            // the same session replaces this query before the next postback here.
            Session["str"] = "select * from wang_Style order by StyleID desc";
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }
    protected void GridView1_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        if (e.CommandName == "Delet")
        {
            string j = e.CommandArgument.ToString();
            // A count above zero means the chosen row is the default. The handler shows a message
            // and returns, so the rebind at the end is skipped.
            str = "select StyleID from wang_Style where IsDefault=1 and StyleID=" + j;
            if (Admin_SQL.GetDataCount(str) > 0)
            {
                Literal1.Text = Admin_SQL.ErrStr("系统提示信息", "对不起！您不能删除系统默认模板！", "errre",false);
                return;
            }
            // StylePath is a virtual path, so MapPath turns it into a disk path. The file is
            // deleted only if it exists, and the row is deleted either way.
            str = "select StylePic from wang_Style where StyleID=" + j;
            SqlDataReader myitem = Admin_SQL.Data_Reader(str);
            if (myitem.Read())
            {
                if (File.Exists(Server.MapPath(myitem[0].ToString())))
                {
                    File.Delete(Server.MapPath(myitem[0].ToString()));
                }
                myitem.Close();
            }
            str = "delete wang_Style where StyleID=" + j;
            Admin_SQL.SQL_Execute(str);

        }
        else if (e.CommandName == "XiTongMoRen")
        {
            string j = e.CommandArgument.ToString();
            // Clearing comes before setting, so at most one row ends up with IsDefault=1. If id j
            // matches no row, no row is left as the default.
            str = "update wang_Style set IsDefault=0 where IsDefault=1";
            Admin_SQL.SQL_Execute(str);
            str = "update wang_Style set IsDefault=1 where StyleID=" + j;
            Admin_SQL.SQL_Execute(str);
            
        }
        // Reached after a delete, after setting a default, and after any other command name, so
        // the grid always shows fresh data.
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);

    }


    protected void FistPage_Click(object sender, EventArgs e)
    {
        GridView1.PageIndex = 0;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }

    protected void PrevPage_Click(object sender, EventArgs e)
    {
        // Guards keep the index within 0 to PageCount-1 before rebinding. At either end the click
        // does nothing.
        if (GridView1.PageIndex > 0)
        {
            GridView1.PageIndex = GridView1.PageIndex - 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }
    protected void NextPage_Click(object sender, EventArgs e)
    {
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
        // Non-numeric input counts as page 1, and the number is clamped to 1..PageCount. With 5
        // pages, "9" gives PageIndex 4, while "abc" and "0" both give PageIndex 0.
        int i = 0;
        if (!Admin_SQL.IsNumeric(FreePage.Text))
        { i = 1; }
        else
        { i = int.Parse(FreePage.Text); }
        if (i < 1)
        { i = 1; }
        else if (i > GridView1.PageCount)
        { i = GridView1.PageCount; }
        GridView1.PageIndex = i - 1;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), GridView1, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);

    }

    protected void GridView1_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        if (e.Row.RowType == DataControlRowType.DataRow)//如果是数据行
        {
            Literal yes = (Literal)e.Row.FindControl("yes");
            LinkButton Del = (LinkButton)e.Row.FindControl("Delet");
            DataRowView dr = (DataRowView)e.Row.DataItem;//获取绑定数据源中对应行的数据
            // Rows whose StylePath is "Win" get a disabled delete link. Every other row gets a
            // browser confirm that must be accepted before the postback.
            if (dr["StylePath"].ToString() == "Win")
            { Del.Enabled = false; }
            else
            {
                Del.Enabled = true;
                Del.Attributes.Add("onclick", "return confirm('删除后数据将不能恢复，您确定删除吗？')");
            }

            // 0 shows a plain cross and 1 a red tick. Any other value leaves the cell empty, and
            // int.Parse throws on a non-integer.
            if (int.Parse(dr["IsDefault"].ToString()) == 0)
            { yes.Text = "<span style='font-size:14px' >×</span>"; }
            else if (int.Parse(dr["IsDefault"].ToString()) == 1)
            { yes.Text = "<span style='color:#FF0000;font-size:14px' >√</span>"; }


        }
    }
}
