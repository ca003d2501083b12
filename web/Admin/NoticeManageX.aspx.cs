/*
 * Manages notices. It lists all wan_Notice rows in a paged grid with its own pager and stats
 * label, deletes single or checked notices, and edits one notice in a title box and rich editor.
 * Each load checks admin_NoTop(false) and AdminRole(1001), then disables btnEdit. Only the "edit"
 * row command enables it again, after loading a record and saving its ID in ViewState, so
 * btnEdit_Click updates the record chosen on the previous round trip. The grid's data source is
 * not kept across postbacks, so every paging or data change goes through BindNotice. BindNotice
 * rebuilds the DataView and refreshes the stats label and the page box.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_NoticeManageX:System.Web.UI.Page {
    
    // 正在编辑的记录ID，随页面的ViewState往返，每个管理员各自一份
    private int nNoticeID { get { return ViewState["nNoticeID"] == null ? -1 : (int)ViewState["nNoticeID"]; } set { ViewState["nNoticeID"] = value; } }
    
    // -------------------------------------------------
    // Field Declarations:
    // -------------------------------------------------
    
    protected System.Web.UI.WebControls.GridView grvNotice;
    
    /// <summary>
    /// Shows the current page, total rows and page count, as written by ShowStatsPage.
    /// </summary>
    protected System.Web.UI.WebControls.Label labCurrentIndex;
    
    /// <summary>
    /// The first, previous, next and last buttons all go to PagerButtonClick and are told apart by
    /// their CommandArgument.
    /// </summary>
    protected System.Web.UI.WebControls.LinkButton btnFirst;
    
    protected System.Web.UI.WebControls.LinkButton btnPrev;
    
    protected System.Web.UI.WebControls.LinkButton btnNext;
    
    protected System.Web.UI.WebControls.LinkButton btnLast;
    
    /// <summary>
    /// BindNotice resets this box to the page actually shown.
    /// </summary>
    protected System.Web.UI.WebControls.TextBox txtGoPage;
    
    protected System.Web.UI.WebControls.Button btnGO;
    
    protected System.Web.UI.WebControls.Button btnDelete;
    
    protected System.Web.UI.WebControls.TextBox txtNoticeTitle;
    
    protected CuteEditor.Editor editNoticeBody;
    
    protected System.Web.UI.WebControls.Button btnEdit;
    
    protected System.Web.UI.HtmlControls.HtmlForm form1;
    
    // -------------------------------------------------
    // Property Declarations:
    // -------------------------------------------------
    
    protected System.Web.Profile.DefaultProfile Profile {
        // Casts the request context's profile to DefaultProfile.
        get {
            return ((System.Web.Profile.DefaultProfile)(this.Context.Profile));
        }
    }
    
    /// <summary>
    /// Gives typed access to the request's HttpApplication instance.
    /// </summary>
    protected System.Web.HttpApplication ApplicationInstance {
        get {
            return ((System.Web.HttpApplication)(this.Context.ApplicationInstance));
        }
    }
    
    // -------------------------------------------------
    // Method Declarations:
    // -------------------------------------------------
    
    protected void Page_Load(object sender, System.EventArgs e) {
        //把用户的信息传到它的主题页上来 否则提示用户登陆
        //由于主题页上不再有退出 返回首页的按钮 所以写这段代码,防止其他方式登陆到成功登陆的主题页上来
        UserSite myPage = new UserSite();
        // When this returns true, the rest of the page setup is skipped.
        if (myPage.admin_NoTop(false))
        {
            return;
        }
        AdminSite myAdmin = new AdminSite();
        if (!myAdmin.AdminRole(1001))
        {
            this.Response.Redirect("Error.aspx");
            return;
        }
        // Disabled on every request, so Update stays usable only in the response where the edit
        // command loaded a record.
        btnEdit.Enabled = false;
        if (!this.Page.IsPostBack)
        {
            BindNotice();
            // The bulk delete button posts only if the client function slcNo_click returns true.
            btnDelete.Attributes["onclick"] = "return slcNo_click();";
        }
    }
    
    // -------------------------------------------------
    // Function:	绑定通知列表数据
    // -------------------------------------------------
    private void BindNotice()
    {
        // The reader is copied into a DataTable by SQLHelper.ConvertdrTodt, so the grid can page
        // over a DataView.
        wan_Notice wan_Notice1 = new wan_Notice();
        SqlDataReader sdrNotice = wan_Notice1.GetNoticeAll();
        DataTable dtNotice = SQLHelper.ConvertdrTodt(sdrNotice);
        grvNotice.DataSource = dtNotice.DefaultView;
        // 绑定的数据源要和分页数据源保持一致，
        grvNotice.DataBind();
        // ShowStatsPage casts DataSource to DataView, so it must run after DataSource is assigned.
        ShowStatsPage();
        txtGoPage.Text = (grvNotice.PageIndex + 1).ToString();
    }
    
    // -------------------------------------------------
    // Function:	行数据绑定时所作的处理用于删除前提示和动作的调整
    // -------------------------------------------------
    protected void grvNotice_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        // Set on every row, header included, and calls the client function ItemOver.
        e.Row.Attributes["onmouseover"] = "ItemOver(this)";
        //让删除具备确认提示框的功能
        LinkButton lnkDelete = (LinkButton)e.Row.FindControl("deleteBtn");
        if (lnkDelete != null)
        {
            lnkDelete.Attributes.Add("onclick", "return confirm('你确定要删除所选择的数据项吗？');");
        }
    }
    
    /// <summary>
    /// Left empty because the grid's built-in "delete" command also raises RowDeleting. The delete
    /// itself happens in grvNotice_RowCommand.
    /// </summary>
    protected void grvNotice_RowDeleting(object sender, GridViewDeleteEventArgs e)
    {
        
    }

    // -------------------------------------------------
    // Function:	行命令事件，获取事件生成的相关参数
    // -------------------------------------------------
    protected void grvNotice_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        wan_Notice wan_Notice1 = new wan_Notice();
        // The two command names are checked in separate ifs. Any other command does nothing here.
        if (e.CommandName == "delete")
        {
            try
            {
                // A bad argument or a failed delete is caught and reported with an alert, and the
                // list is not rebound.
                wan_Notice1.DeleteNotice(int.Parse(e.CommandArgument.ToString()));
                BindNotice();
                Response.Write("<script>alert('数据删除成功！');</script>");
            }
            catch (Exception SQLExc)
            {

                Response.Write("<script>alert('数据删除失败！');</script>");
            }
        }
        if (e.CommandName == "edit")
        {
            // If no row is found, the fields stay as they were and btnEdit remains disabled.
            SqlDataReader sdrNotice = wan_Notice1.GetNoticeByID(int.Parse(e.CommandArgument.ToString()));
            if (sdrNotice.Read())
            {
                // Stored in ViewState so the next postback's btnEdit_Click knows which notice to
                // update.
                nNoticeID = int.Parse(e.CommandArgument.ToString());
                txtNoticeTitle.Text = sdrNotice["NoticeTitle"].ToString();
                editNoticeBody.Text = sdrNotice["NoticeBody"].ToString();
                btnEdit.Enabled = true;
            }
            sdrNotice.Close();
        }
    }

    //删除按钮单击事件，点击后将会将所有选择中的数据删除
    protected void btnDelete_Click(object sender, EventArgs e)
    {
        string NoticeID = "";
        NoticeID = Request.Form.Get("checkboxname");
        // Checked boxes post as one comma-joined value, so "2,5" deletes notice 2 and then notice
        // 5.
        string[] Notice = NoticeID.Split(',');
        wan_Notice wan_Notice1 = new wan_Notice();
        int i;
        try
        {
            // A value that fails to convert stops the loop after the earlier deletes. The failure
            // alert is shown, and the grid is not rebound.
            for (i = 0; i < Notice.Length; i++)
            {
                wan_Notice1.DeleteNotice(Convert.ToInt32(Notice[i]));
            }
            BindNotice();
            Response.Write("<script>alert('数据删除成功！');</script>");
        }
        catch (Exception SQLExc)
        {
            Response.Write("<script>alert('数据删除失败！');</script>");
        }
    }
    
    /// <summary>
    /// Left empty because the built-in "edit" command raises RowEditing. Editing loads the form
    /// fields instead of putting the grid into edit mode.
    /// </summary>
    protected void grvNotice_RowEditing(object sender, GridViewEditEventArgs e)
    {
        
    }

    protected void btnEdit_Click(object sender, EventArgs e)
    {
        wan_Notice wan_Notice1 = new wan_Notice();
        try
        {
            // Saves under the ViewState ID, which is -1 when none was loaded, with the session's
            // UserID. A missing session value throws and is reported as a failure.
            wan_Notice1.UpdateNotice(nNoticeID, txtNoticeTitle.Text, editNoticeBody.Text, int.Parse(Session["UserID"].ToString()));
            BindNotice();
            // The fields are cleared only after a successful update, so a failure keeps what was
            // typed.
            txtNoticeTitle.Text = "";
            editNoticeBody.Text = "";
            Response.Write("<script>alert('数据修改成功！');</script>");
        }
        catch (Exception SQLExc)
        {
            Response.Write("<script>alert('数据修改失败！');</script>");
        }
    }
    protected void PagerButtonClick(object sender, EventArgs e)
    {
        // The argument picks the action. Any other value is parsed as a 0-based index, so "2"
        // shows the third page and a non-numeric value throws FormatException.
        string arg = ((LinkButton)sender).CommandArgument;

        switch (arg)
        {
            case "first":
                grvNotice.PageIndex = 0;
                break;
            case "next":
                // Next and previous are bounds-checked; first and last set the index directly.
                if (grvNotice.PageIndex < (grvNotice.PageCount - 1))
                    grvNotice.PageIndex += 1;
                break;
            case "prev":
                if (grvNotice.PageIndex > 0)
                    grvNotice.PageIndex -= 1;
                break;
            case "last":
                grvNotice.PageIndex = grvNotice.PageCount - 1;
                break;
            default:
                grvNotice.PageIndex = Convert.ToInt32(arg);
                break;
        }
        // The grid must be rebound after each page change, because its data source is not kept
        // across postbacks.
        BindNotice();
    }
    
    private void ShowStatsPage()
    {
        // For example, PageIndex 1 with 23 rows and PageCount 3 gives "第2页,共23条/3页".
        this.labCurrentIndex.Text = "第" + (grvNotice.PageIndex + 1) + "页,共" + ((DataView)grvNotice.DataSource).Count + "条/" + grvNotice.PageCount + "页";
    }

    protected void btnGO_Click(object sender, EventArgs e)
    {
        int nGoPage;
        // With PageCount 5, "3" gives index 2, while "9" or "abc" leaves the page unchanged.
        // BindNotice then writes the page actually shown back into the box.
        if (int.TryParse(this.txtGoPage.Text.Trim(), out nGoPage))
        {
            int gopage = nGoPage - 1;
            if (gopage >= 0 && gopage < grvNotice.PageCount)
            {
                grvNotice.PageIndex = gopage;
            }
        }
        this.BindNotice();
    }
}
