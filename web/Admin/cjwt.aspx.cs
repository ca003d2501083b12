/*
 * Admin page for listing, editing and deleting wan_Help entries in a paged GridView. Page_Load
 * checks the admin gate and permission 1004, and BindHelp reloads all entries and refreshes the
 * page counter and the jump box. An edit command on a row loads that row's title and body into the
 * form and keeps its ID in nHelpID, so the later btnEdit_Click postback updates the same entry.
 * Entries can be deleted one row at a time or all ticked checkboxes at once, and each change or
 * page move ends with BindHelp.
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

public partial class Admin_cjwt : System.Web.UI.Page
{
    /// <summary>
    /// 正在编辑的记录ID，随页面的ViewState往返，每个管理员各自一份
    /// </summary>
    private int nHelpID { get { return ViewState["nHelpID"] == null ? -1 : (int)ViewState["nHelpID"]; } set { ViewState["nHelpID"] = value; } }
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite us = new UserSite();
        if (us.admin_NoTop(false))
        {
            return;
        }
        AdminSite AdminAccess = new AdminSite();//取得操作权限，检查当前用户是否有权限组
        if (!AdminAccess.AdminRole(1004))
        {
            Response.Redirect("Error.aspx");//没有权限访问
        }
    
        // This runs on every request, postbacks included. Only a successful edit command later in
        // the same request enables the button again, so an update can be sent only right after an
        // entry has been loaded.
        btnEdit.Enabled = false;
        if (!Page.IsPostBack)
        {
            BindHelp();
            btnDelete.Attributes["onclick"] = "return slcNo_click();";
        }
    }

    private void BindHelp()
    {
        wan_Help help = new wan_Help();
        SqlDataReader dr = help.GetHelp();
        // The reader is turned into a DataTable so the GridView can page over it in memory.
        // ShowStatsPage depends on DataSource being a DataView.
        DataTable dt = SQLHelper.ConvertdrTodt(dr);
        grvHelp.DataSource = dt.DefaultView;
        grvHelp.DataBind();
        ShowStatsPage();
        // The jump box shows the 1-based page number; for example, PageIndex 2 shows 3.
        txtGoPage.Text = (grvHelp.PageIndex + 1).ToString();
    }

    protected void grvHelp_RowDataBound(object sender, GridViewRowEventArgs e)                  
    {
        if (e.Row.RowType == DataControlRowType.DataRow)
        {
            e.Row.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#B9D1F3',this.style.fontWeight='';");
            e.Row.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor,this.style.fontWeight='';");
        }

        // This runs for every row type, and the null check skips rows that have no deleteBtn
        // control.
        LinkButton btn = (LinkButton)e.Row.FindControl("deleteBtn");
        if (btn != null)
        {
            //增加点击删除按钮时的客户端确认
            btn.Attributes.Add("onclick", "return confirm('你确定要删除所选择的数据项吗？');");
        }
    }

    protected void grvHelp_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        wan_Help help = new wan_Help();
        //删除
        if (e.CommandName == "delete")
        {
            try
            {
                // CommandArgument holds the entry's ID. A failed parse or delete goes to the
                // catch, which only shows the failure alert, and the grid is not rebound.
                help.DeleteHelp(int.Parse(e.CommandArgument.ToString()));
                BindHelp();
                Response.Write("<script>alert('数据删除成功！');</script>");

            }
            catch (Exception)
            {
                Response.Write("<script>alert('数据删除失败！');</script>");
            }
        }
        //编辑
        if (e.CommandName == "edit")
        {
            SqlDataReader dr = help.GetHelpByID(Int32.Parse(e.CommandArgument.ToString()));
            // The form and nHelpID change only when a row with that ID is found. Otherwise they
            // keep their earlier values and the edit button stays disabled.
            if (dr.Read())
            {
                nHelpID = int.Parse(e.CommandArgument.ToString());
                txtHelpTitle.Text = dr["HelpTitle"].ToString();
                editHelpBody.Text = dr["HelpBody"].ToString();
                btnEdit.Enabled = true;
            }
            dr.Close();

        }
    }


    protected void btnDelete_Click(object sender, EventArgs e)
    {
        string str = "";
        str = Request.Form.Get("checkboxname");
        // checkboxname arrives as the comma-joined values of the ticked boxes; for example, "3,7"
        // deletes entries 3 and 7. If one delete throws, the entries before it stay deleted and
        // the grid is not rebound.
        string[] strArr = str.Split(',');
        wan_Help help = new wan_Help();
        try
        {
            for (int i = 0; i < strArr.Length; i++)
            {
                help.DeleteHelp(Convert.ToInt32(strArr[i]));
            }
            BindHelp();
            Response.Write("<script>alert('数据删除成功！');</script>");

        }
        catch (Exception)
        {
            Response.Write("<script>alert('数据删除失败！');</script>");
        }
    }
    protected void grvHelp_RowDeleting(object sender, GridViewDeleteEventArgs e)
    {


    }
    protected void grvHelp_RowEditing(object sender, GridViewEditEventArgs e)
    {

    }
    protected void btnEdit_Click(object sender, EventArgs e)
    {
        wan_Help help = new wan_Help();
        try
        {
            // The title and body go to the entry this page last loaded for editing.
            help.UpdateHelp(nHelpID, txtHelpTitle.Text, editHelpBody.Text);
            BindHelp();
            txtHelpTitle.Text = "";
            editHelpBody.Text = "";
            Response.Write("<script>alert('数据修改成功！');</script>");
        }
        catch (Exception)
        {
            Response.Write("<script>alert('数据修改失败！');</script>");
        }
    }
    //自定义翻页
    protected void PagerButtonClick(object sender, EventArgs e)
    {

        string arg = ((LinkButton)sender).CommandArgument;
        // first, next, prev and last move relative to the current page, and next and prev stop at
        // the ends. Any other argument is converted to a 0-based page index.
        switch (arg)
        {
            case "first":
                grvHelp.PageIndex = 0;
                break;
            case "next":
                if (grvHelp.PageIndex < (grvHelp.PageCount - 1))
                {
                    grvHelp.PageIndex = grvHelp.PageIndex + 1;
                }
                break;
            case "prev":
                if (grvHelp.PageIndex > 0)
                {
                    grvHelp.PageIndex = grvHelp.PageIndex - 1;
                }
                break;
            case "last":
                grvHelp.PageIndex = grvHelp.PageCount - 1;
                break;
            default:
                grvHelp.PageIndex = System.Convert.ToInt32(arg);
                break;
        }
        BindHelp();
    }
    private void ShowStatsPage()
    {
        // Example: PageIndex 0 with 25 rows and a page size of 10 gives 第1页,共25条/3页.
        labCurrentIndex.Text = "第" + (grvHelp.PageIndex + 1) + "页,共" + ((DataView)grvHelp.DataSource).Count + "条/" + grvHelp.PageCount + "页";
    }

    protected void btnGO_Click(object sender, EventArgs e)
    {
        int gopage;
        if (txtGoPage.Text.Trim() != "" && int.TryParse(txtGoPage.Text.Trim(), out gopage))
        {
            // The entered number is 1-based. A value out of range, or text that is not a number,
            // leaves the page unchanged, but the grid is still rebound.
            gopage = gopage - 1;
            if (gopage >= 0 && gopage < grvHelp.PageCount)
            {
                grvHelp.PageIndex = gopage;
            }
        }
        BindHelp();
    }
}
