/*
 * Manages MoveMent entries through wan_Help. Page_Load checks login and role 1010, disables the
 * edit button on every request, and binds the grid on the first one. The grid's "edit" command
 * loads a row into the edit fields, remembers its ID in nMoveMentID and enables btnEdit for that
 * response. btnEdit_Click saves the fields back to that ID. The paging, goto, delete and save
 * handlers all finish through BindMoveMent, which also refreshes the status label and the goto
 * box.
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

public partial class Admin_hydt : System.Web.UI.Page
{
    // 正在编辑的记录ID，随页面的ViewState往返，每个管理员各自一份
    private int nMoveMentID { get { return ViewState["nMoveMentID"] == null ? -1 : (int)ViewState["nMoveMentID"]; } set { ViewState["nMoveMentID"] = value; } }
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite UserSite_ID = new UserSite();
        if (UserSite_ID.admin_NoTop(false))
        {
            return;
        }

        AdminSite Admin_SQL = new AdminSite();
        if (!Admin_SQL.AdminRole(1010))
        {
            Response.Redirect("Error.aspx");
            return;
        }
        // Page_Load runs before the postback's event handlers, so btnEdit is enabled only in the
        // response to an "edit" row command that found its row.
        btnEdit.Enabled = false;
        if (!Page.IsPostBack)
        {
            BindMoveMent();
            // The client-side slcNo_click return value decides whether the batch delete posts
            // back.
            btnDelete.Attributes["onclick"] = "return slcNo_click();";
        }
    }
    private void BindMoveMent()
    {
        wan_Help objMoveMent = new wan_Help();
        SqlDataReader reader = objMoveMent.GetMoveMent();           //获取一个读取器
        // The reader is copied into a DataTable so the grid binds to a DataView. That lets the
        // grid page, and lets ShowStatsPage read the total row count.
        DataTable dt = SQLHelper.ConvertdrTodt(reader);
        grvMoveMent.DataSource = dt.DefaultView;
        grvMoveMent.DataBind();
        ShowStatsPage();
        txtGoPage.Text = (grvMoveMent.PageIndex + 1).ToString();
    }
    protected void grvMoveMent_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        wan_Help objHelp = new wan_Help();
        if (e.CommandName == "delete")
        {
            try
            {
                objHelp.DeleteMoveMent(int.Parse(e.CommandArgument.ToString()));
                BindMoveMent();                                                             //重新绑定页面

                // Response.Write puts the alert script ahead of the page markup in the response.
                Response.Write("<script>alert('数据删除成功！');</script>");                //弹出对话成功框
            }
            catch (Exception)
            {
                Response.Write("<script>alert('数据删除失败！');</script>");                //弹出对话失败框
            }
        }

        if (e.CommandName == "edit")
        {
            // When no row has that ID, the fields stay unchanged and btnEdit stays disabled.
            SqlDataReader reader = objHelp.GetMoveMentByID(int.Parse(e.CommandArgument.ToString()));
            if (reader.Read())
            {
                nMoveMentID = int.Parse(e.CommandArgument.ToString());
                txtMoveMentTitle.Text = reader["MoveMentTitle"].ToString();
                editMoveMentBody.Text = reader["MoveMentBody"].ToString();
                btnEdit.Enabled = true;
            }
            reader.Close();
        }
    }
    /// <summary>
    /// These empty handlers exist because the grid raises RowDeleting and RowEditing for the delete
    /// and edit command names. Bound in code rather than through a data source control, it throws
    /// if those events go unhandled.
    /// </summary>
    protected void grvMoveMent_RowDeleting(object sender, GridViewDeleteEventArgs e)
    {

    }
    protected void grvMoveMent_RowEditing(object sender, GridViewEditEventArgs e)
    {

    }
    protected void grvMoveMent_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        if (e.Row.RowType == DataControlRowType.DataRow)
        {
            e.Row.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#B9D1F3',this.style.fontWeight='';");
            e.Row.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor,this.style.fontWeight='';");
        }

        // FindControl runs for header and footer rows too, where deleteBtn is absent, hence the
        // null check.
        LinkButton deleteBtn = (LinkButton)e.Row.FindControl("deleteBtn");      //绑定删除前的验证消息
        if (deleteBtn != null)
        {
            deleteBtn.Attributes.Add("onclick", "return confirm('你确定要删除所选择的数据项吗？');");
        }
    }
    protected void PagerButtonClick(object sender, System.EventArgs e)
    {
        string arg = ((LinkButton)sender).CommandArgument;
        switch (arg)
        {
            case "first":
                grvMoveMent.PageIndex = 0;
                break;
            case "next":
                if (grvMoveMent.PageIndex < grvMoveMent.PageCount - 1)
                    grvMoveMent.PageIndex += 1;
                break;
            case "prev":
                if (grvMoveMent.PageIndex > 0)
                    grvMoveMent.PageIndex -= 1;
                break;
            case "last":
                grvMoveMent.PageIndex = grvMoveMent.PageCount - 1;
                break;
            default:
                // Any other argument is taken as a zero-based page index. A non-numeric one makes
                // Convert.ToInt32 throw.
                grvMoveMent.PageIndex = System.Convert.ToInt32(arg);
                break;
        }
        BindMoveMent();
    }
    private void ShowStatsPage()
    {
        // For example, the second page of 45 rows spread over 3 pages reads 第2页,共45条/3页.
        labCurrentIndex.Text = "第" + (grvMoveMent.PageIndex + 1) + "页,共" + ((DataView)grvMoveMent.DataSource).Count + "条/" + grvMoveMent.PageCount + "页";
    }
    protected void btnGO_Click(object sender, EventArgs e)
    {
        int nGoPage;
        // Non-numeric or out-of-range input keeps the current page. The rebind still runs and
        // resets txtGoPage to the current page number.
        if (int.TryParse(txtGoPage.Text.Trim(), out nGoPage))
        {
            int nPage = nGoPage - 1;
            if (nPage >= 0 && nPage < grvMoveMent.PageCount)
            {
                grvMoveMent.PageIndex = nPage;
            }
        }
        BindMoveMent();
    }

    protected void btnDelete_Click(object sender, EventArgs e)
    {
        string str = "";
        // Checkboxes sharing the name checkboxname post as one comma-separated value, so "3,7,9"
        // deletes IDs 3, 7 and 9 in turn. A failure part-way leaves the earlier deletions in place
        // and reports failure.
        str = Request.Form.Get("checkboxname");
        string[] arr = str.Split(',');
        wan_Help objMoveMent = new wan_Help();
        int i = 0;
        try
        {
            for (i = 0; i < arr.Length; i++)
            {
                objMoveMent.DeleteMoveMent(Convert.ToInt32(arr[i]));
            }
            BindMoveMent();
            Response.Write("<script>alert('数据删除成功！');</script>");
        }
        catch (Exception)
        {
            Response.Write("<script>alert('数据删除失败！');</script>");
        }
    }

    protected void btnEdit_Click(object sender, EventArgs e)
    {
        wan_Help objHelp = new wan_Help();

        try
        {
            // nMoveMentID is -1 unless an edit was loaded in this page's ViewState. A non-numeric
            // Session["UserID"] throws and is reported as a failed update.
            objHelp.UpdateMoveMent(nMoveMentID, txtMoveMentTitle.Text, editMoveMentBody.Text, int.Parse(Session["UserID"].ToString()));
            BindMoveMent();

            txtMoveMentTitle.Text = "";
            editMoveMentBody.Text = "";
            Response.Write("<script>alert('数据修改成功！');</script>");
        }
        catch (Exception)
        {
            Response.Write("<script>alert('数据修改失败！');</script>");
        }
    }
}
