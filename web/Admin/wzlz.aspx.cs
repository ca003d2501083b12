/*
 * Admin page for visitor messages. A paged grid lists every message, a row edit command loads one
 * into the form and enables a reply box, and the reply button stores the reply against that
 * message with the acting admin's session UserID. The selected message ID travels in view state,
 * so the reply targets whatever row was last picked, and -1 means none. An id query string instead
 * shows a message with its existing reply read-only. Every paging action rebinds the full list
 * from the database.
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

public partial class Admin_wzlz : System.Web.UI.Page
{
    // 正在编辑的记录ID，随页面的ViewState往返，每个管理员各自一份
    private int nLeaveID { get { return ViewState["nLeaveID"] == null ? -1 : (int)ViewState["nLeaveID"]; } set { ViewState["nLeaveID"] = value; } }

    /// <summary>
    /// PageLoad
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite User = new UserSite();
        if (User.admin_NoTop(false))
        {
            return; //判断是否登陆
        }
        AdminSite Admin = new AdminSite();
        if (!Admin.AdminRole(1005))
        {
            Response.Redirect("Error.aspx");
            return;
        }
        // The reply button starts disabled on each request; only a successful edit command later
        // in the same request turns it on.
        btnEdit.Enabled = false;
        if (!Page.IsPostBack)
        {
            BindLeaveword();                                                    //绑定全部留言
            // Batch delete posts back only when the client function slcNo_click does not return
            // false.
            btnDelete.Attributes["onclick"] = "return slcNo_click();";          //验证ID
            if (Request.QueryString["id"] != null)                             //编辑留言
            {
                // The query id must be an integer; the message is then shown with its stored reply
                // in a read-only box.
                BindAll(int.Parse(Request.QueryString["id"].ToString()));
            }
        }
    }

    /// <summary>
    /// 显示留言
    /// </summary>
    private void BindLeaveword()
    {
        wan_LeaveWord LeaveWordInfo = new wan_LeaveWord();              //实例化LeaveWord类
        SqlDataReader DataReader = LeaveWordInfo.GetLeaveWordAll();           //Select留言信息
        // Converting the reader to a DataTable gives a DataView source, which ShowStatsPage casts
        // to count rows and which the grid pages through by PageIndex.
        DataTable DataTable = SQLHelper.ConvertdrTodt(DataReader);
        grvLeaveword.DataSource = DataTable.DefaultView;                   //绑定Data
        grvLeaveword.DataBind();
        // Must run after DataBind so PageCount and the source are current.
        ShowStatsPage();
        // The go box is reset to the shown page, 1-based, e.g. PageIndex 2 shows 3.
        txtGoPage.Text = (grvLeaveword.PageIndex + 1).ToString();
    }

    //删除单行
    protected void grvLeaveword_RowDeleting(object sender, GridViewDeleteEventArgs e)
    {

    }

    //DataRow颜色变化
    protected void grvLeaveword_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        //显示所有行
        if (e.Row.RowType == DataControlRowType.DataRow)
        {
            e.Row.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#B9D1F3',this.style.fontWeight='';");
            e.Row.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor,this.style.fontWeight='';");
        }
        //确定删除时的提示
        LinkButton DeleteBtn = (LinkButton)e.Row.FindControl("deleteBtn");     //显示删除按钮
        // Only rows holding a deleteBtn get the confirm prompt; a false confirm cancels the
        // postback.
        if (DeleteBtn != null)
        {
            DeleteBtn.Attributes.Add("onclick", "return confirm('你确定要删除所选择的数据项吗？');");
        }
    }

    //操作留言
    protected void grvLeaveword_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        wan_LeaveWord LeaveWordInfo = new wan_LeaveWord();                  //实例化LeaveWord类
        if (e.CommandName == "delete")                                      //删除内容
        {
            try
            {
                // A non-integer argument and a failed delete both end in the failure alert without
                // a rebind.
                LeaveWordInfo.DeleteLeaveword(int.Parse(e.CommandArgument.ToString()));   //删除
                BindLeaveword();
                Response.Write("<script>alert('数据删除成功！');</script>");
            }
            catch (Exception)
            {
                Response.Write("<script>alert('数据删除失败！');</script>");
            }
        }
        if (e.CommandName == "edit")                                      //编辑
        {
            SqlDataReader DataReader = LeaveWordInfo.GetLeaveWordByID(int.Parse(e.CommandArgument.ToString()));     //Select回复信息
            // The fields fill and the reply box unlocks only when the message exists; otherwise
            // the previous selection stays.
            if (DataReader.Read())
            {
                nLeaveID = int.Parse(e.CommandArgument.ToString());
                txtNickName.Text = DataReader["NickName"].ToString();       //用户昵称
                txtLeaveTitle.Text = DataReader["LeaveTitle"].ToString();   //留言主题
                txtQQ.Text = DataReader["QQ"].ToString();                   //QQ
                txtEmail.Text = DataReader["Email"].ToString();             //E-Mail
                // The body goes into a label, so it is HTML-encoded; the text boxes take raw
                // values.
                labLeaveBody.Text = HttpUtility.HtmlEncode(DataReader["LeaveBody"].ToString());     //留言内容
                btnEdit.Enabled = true;
                // Undoes the read-only state BindAll sets when the page is opened with an id.
                txtReplyContent.ReadOnly = false;
            }
            DataReader.Close();
        }
    }
    //改变Row所在行模式
    protected void grvLeaveword_RowEditing(object sender, GridViewEditEventArgs e)
    {

    }

    /// <summary>
    /// Delete留言信息
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void btnDelete_Click(object sender, EventArgs e)
    {
        string strs = "";                               //定义字符串
        strs = Request.Form.Get("checkboxname");        //获得ID序号

        string deleteinfo = strs;                       //获得处理后字符串
        // As in the other batch pages, "4,9" deletes messages 4 and 9; a failure midway keeps
        // earlier deletes and skips the rebind.
        string[] strarry = deleteinfo.Split(',');       //用“，”分割成字符串组
        wan_LeaveWord LeaveWordInfo = new wan_LeaveWord();      //实例化LeaveWord类
        try                                             //批量删除留言数据
        {
            for (int i = 0; i < strarry.Length; i++)
            {
                LeaveWordInfo.DeleteLeaveword(Convert.ToInt32(strarry[i]));
            }
            BindLeaveword();                                   //刷新页面
            Response.Write("<script>alert('数据删除成功！');</script>");
        }
        catch (Exception)
        {
            Response.Write("<script>alert('数据删除失败！');</script>");
        }
    }
    /// <summary>
    /// 分页事件
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void PagerButtonClick(object sender, EventArgs e)
    {
        // The pager link's CommandArgument is first, prev, next, last or a 0-based page index
        // parsed by Convert.ToInt32, e.g. "2" shows the third page.
        string arg = ((LinkButton)sender).CommandArgument;

        switch (arg)
        {
            case "next":
                // Next and prev stop at the ends, so clicking past them just rebinds the same
                // page.
                if (grvLeaveword.PageIndex < (grvLeaveword.PageCount - 1))
                    grvLeaveword.PageIndex += 1;
                break;
            case "prev":
                if (grvLeaveword.PageIndex > 0)
                    grvLeaveword.PageIndex -= 1;
                break;
            case "last":
                grvLeaveword.PageIndex = (grvLeaveword.PageCount - 1);
                break;
            case "first":
                grvLeaveword.PageIndex = 0;
                break;

            default:
                grvLeaveword.PageIndex = Convert.ToInt32(arg);
                break;
        }
        BindLeaveword();               //绑定留言数据
    }
    /// <summary>
    /// 获取当前页控件显示当前页号/页数
    /// </summary>
    private void ShowStatsPage()
    {
        // Shows the 1-based page, the row count from the bound DataView and the page total, e.g.
        // PageIndex 0 with 45 rows over 3 pages reads 第1页,共45条/3页.
        labCurrentIndex.Text = "第" + (grvLeaveword.PageIndex + 1) + "页,共" + ((DataView)grvLeaveword.DataSource).Count + "条/" + grvLeaveword.PageCount + "页";          //显示页数
    }
    protected void btnGO_Click(object sender, EventArgs e)
    {
        int InputPage;
        // Entries that are not numbers or fall outside 1..PageCount leave the page unchanged, e.g.
        // 0 or 99 on a 3-page grid; the list is rebound either way, which also resets the go box.
        if (int.TryParse(txtGoPage.Text.Trim(), out InputPage))
        {
            int InputPageIndex = InputPage - 1;
            if (InputPageIndex >= 0 && InputPageIndex < grvLeaveword.PageCount)
            {
                grvLeaveword.PageIndex = InputPageIndex;
            }
        }
        BindLeaveword();
    }


    /// <summary>
    /// 修改leaveword信息
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void btnEdit_Click(object sender, EventArgs e)
    {
        wan_LeaveWord LeaveWordInfo = new wan_LeaveWord();      //实例化LeaveWord类
        try
        {
            // Uses the ID from the last edit command; with no prior pick it passes -1.
            LeaveWordInfo.UpdateLeaveWord(nLeaveID, txtReplyContent.Text, int.Parse(Session["UserID"].ToString()));  //修改信息
            BindLeaveword();                                    //刷新信息
            txtReplyContent.Text = "";                          //清空TextBox
            Response.Write("<script>alert('回复信息成功！');</script>");
        }
        catch (Exception ex)
        {
            // Failures are rethrown with the same message and the original as inner exception, so
            // no alert is written.
            throw new Exception(ex.Message, ex);
        }
    }
    private void BindAll(int nLeaveID)
    {
        wan_LeaveWord LeaveWordInfo = new wan_LeaveWord();
        SqlDataReader DataReader = LeaveWordInfo.GetLeaveWordByID(nLeaveID);
        if (DataReader.Read())
        {
            txtEmail.Text = DataReader["Email"].ToString();
            txtLeaveTitle.Text = DataReader["LeaveTitle"].ToString();
            txtQQ.Text = DataReader["QQ"].ToString();
            txtNickName.Text = DataReader["NickName"].ToString();
            labLeaveBody.Text = HttpUtility.HtmlEncode(DataReader["LeaveBody"].ToString());
            // On this query-string path the stored reply is shown but locked, and the nLeaveID
            // field is left unchanged, so this path does not prepare a reply save.
            txtReplyContent.ReadOnly = true;
            txtReplyContent.Text = DataReader["ReplyContent"].ToString();
        }
        DataReader.Close();
    }
}
