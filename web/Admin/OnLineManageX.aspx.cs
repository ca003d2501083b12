/*
 * Lets an administrator list the online customer-service records in grvCustom and change one
 * record's real name and QQ. Page_Load passes the request through the UserSite and AdminSite
 * checks, binds the grid only on the first request, and turns btnEdit off on every request. A
 * row's "edit" command loads that record into the two text boxes, stores its ID in nCustomID and
 * turns btnEdit back on. btnEdit_Click then writes the boxes back through Users.UpDateCustom and
 * rebinds the grid.
 */
using System;
using System.Data.SqlClient;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_OnLineManageX:System.Web.UI.Page {
    
    // 正在编辑的记录ID，随页面的ViewState往返，每个管理员各自一份
    private int nCustomID { get { return ViewState["nCustomID"] == null ? -1 : (int)ViewState["nCustomID"]; } set { ViewState["nCustomID"] = value; } }
    
    // -------------------------------------------------
    // Field Declarations:
    // -------------------------------------------------
    
    protected System.Web.UI.WebControls.GridView grvCustom;
    
    protected System.Web.UI.WebControls.TextBox txtRealName;
    
    protected System.Web.UI.WebControls.TextBox txtCustomQQ;
    
    protected System.Web.UI.WebControls.Button btnEdit;
    
    protected System.Web.UI.HtmlControls.HtmlForm form1;
    
    // -------------------------------------------------
    // Property Declarations:
    // -------------------------------------------------
    
    protected System.Web.Profile.DefaultProfile Profile {
        get {
            return ((System.Web.Profile.DefaultProfile)(this.Context.Profile));
        }
    }
    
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
        if (myPage.admin_NoTop(false))
        {
            // When admin_NoTop(false) returns true, the rest of the load is skipped, so nothing is
            // bound and the role check does not run.
            return;
        }
        AdminSite myAdmin = new AdminSite();
        // Access needs AdminSite role 1007; without it the request goes to Error.aspx before any
        // data is read.
        if (!myAdmin.AdminRole(1007))
        {
            this.Response.Redirect("Error.aspx");
            return;
        }
        if (!this.Page.IsPostBack)
        {
            BindCustom();
        }
        // Load runs before postback events, so this turns the button off on every request.
        // grvCustom_RowCommand turns it on again only when a record is found, so the button is on
        // only in the response that follows picking a row.
        btnEdit.Enabled = false;
    }
    
    // -------------------------------------------------
    // Function:	BindCustom() 绑定在线客服数据
    // Input:		NULL
    // Returns:		NULL
    // Description:	绑定数据到GridViw列表中
    // -------------------------------------------------
    private void BindCustom()
    {
        Users Users1 = new Users();
        SqlDataReader sdrCustom = Users1.GetCustomQQ();
        // The reader from GetCustomQQ is given to the grid as it is, and DataBind reads it once,
        // forward only.
        grvCustom.DataSource = sdrCustom;
        grvCustom.DataBind();
    }
    
    // -------------------------------------------------
    // Function:	btnEdit_Click(object sender, EventArgs e) 修改单击事件处理函数
    // Input:		Object对象满参数列表
    // Returns:		NULL
    // Description:	保存对所选客服数据的修改
    // -------------------------------------------------
    protected void btnEdit_Click(object sender, EventArgs e)
    {
        Users Users1 = new Users();
        try
        {
            // nCustomID is -1 unless grvCustom_RowCommand stored a found record's ID on an earlier
            // postback.
            Users1.UpDateCustom(nCustomID, txtRealName.Text, txtCustomQQ.Text);
            BindCustom();
            // The boxes are cleared after the rebind, but nCustomID keeps the last ID, so a later
            // save targets the same record.
            txtCustomQQ.Text = "";
            txtRealName.Text = "";
            Response.Write("<script>alert('客服数据修改成功');</script>");
        }
        catch (Exception SQLExc)
        {
            // A failure in the update or the rebind reaches the caller as a plain Exception with
            // the same message and the original as its inner exception. In that case the boxes are
            // not cleared and no alert is written.
            throw new Exception(SQLExc.Message, SQLExc);
        }
    }
    
    protected void grvCustom_RowEditing(object sender, GridViewEditEventArgs e)
    {
       
    }
    
    // -------------------------------------------------
    // Function:	grvCustom_RowDataBound(object sender, GridViewRowEventArgs e) 行数据绑定时所作的处理
    // Input:		Object对象满参数列表
    // Returns:		NULL
    // Description:	绑定行数据时设置鼠标经过时的行颜色
    // -------------------------------------------------
    protected void grvCustom_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        if (e.Row.RowType == DataControlRowType.DataRow)
        {
            // currentcolor is a script global that holds the row's background from before the
            // hover colour, and onmouseout puts it back.
            e.Row.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#B9D1F3',this.style.fontWeight='';");
            e.Row.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor,this.style.fontWeight='';");
        }
    }
    
    // -------------------------------------------------
    // Function:	grvCustom_RowCommand(object sender, GridViewCommandEventArgs e) 行操作时具备提示信息或其它操作
    // Input:		Object对象满参数列表
    // Returns:		NULL
    // Description:	读取所选客服数据以便修改
    // -------------------------------------------------
    protected void grvCustom_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        Users Users1 = new Users();
        if (e.CommandName == "edit")
        {
            // CommandArgument must hold an int record ID; any other text makes int.Parse throw
            // FormatException.
            SqlDataReader sdrCustom = Users1.GetCustomByID(int.Parse(e.CommandArgument.ToString()));
            if (sdrCustom.Read())
            {
                // The ID is stored only once the record is found, so an unknown ID leaves the
                // previous nCustomID and the boxes unchanged.
                nCustomID = int.Parse(e.CommandArgument.ToString());
                txtRealName.Text = sdrCustom["RealName"].ToString();
                txtCustomQQ.Text = sdrCustom["CustomQQ"].ToString();
                btnEdit.Enabled = true;
            }
            sdrCustom.Close();
        }
    }
}
