/*
 * Manages game records through wan_Game: it lists them in a paged grid, deletes one or several,
 * and edits a record's name and rank. Access follows the same admin_NoTop and AdminRole pattern,
 * here with role 1003. BindGame reloads all rows on each call, binds them and refreshes the page
 * label and go-to box, so every handler that changes data or the page index ends by calling it.
 * Editing takes two postbacks: the "edit" row command loads a record into the text boxes and
 * stores its id in the ViewState-backed nGameID, and btnEdit_Click later saves under that id.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_ml : System.Web.UI.Page
{
    // 正在编辑的记录ID，随页面的ViewState往返，每个管理员各自一份
    private int nGameID { get { return ViewState["nGameID"] == null ? -1 : (int)ViewState["nGameID"]; } set { ViewState["nGameID"] = value; } }

    protected void Page_Load(object sender, EventArgs e)
    {
        //首先检查模块权限
        UserSite UserSite = new UserSite();
        if (UserSite.admin_NoTop(false))
        {
            return;
        }
        AdminSite auth = new AdminSite();
        if (!auth.AdminRole(1003))
        {
            Response.Redirect("Error.aspx");
            return;
        }
        // The save button is disabled at the start of every request. Only the edit row command,
        // which runs after Page_Load, turns it back on.
        btnEdit.Enabled = false;
        if (!Page.IsPostBack)
        {
            // The postback goes ahead only when the client function slcNo_click returns true.
            btnDelete.Attributes["onclick"] = "return slcNo_click();";
            BindGame();
        }
    }

    private void BindGame()
    {
        wan_Game objGame = new wan_Game();
        SqlDataReader drGame = objGame.GetGame();

        // The reader becomes a DataTable so the grid can page over a DataView and ShowStatsPage
        // can count its rows.
        DataTable dtGame = SQLHelper.ConvertdrTodt(drGame);
        grvGame.DataSource = dtGame.DefaultView;
        grvGame.DataBind();

        // Called after DataBind so that PageCount reflects the newly bound rows.
        ShowStatsPage();

        txtGoPage.Text = (grvGame.PageIndex + 1).ToString();
    }

    /// <summary>
    /// GridView raises RowEditing for the command name "edit" and throws if no handler is attached,
    /// so this empty handler must stay while the row command does the work.
    /// </summary>
    protected void grvGame_RowEditing(object sender, GridViewEditEventArgs e)
    {
    }

    /// <summary>
    /// The same applies to "delete", which raises RowDeleting; without a handler the grid throws.
    /// </summary>
    protected void grvGame_RowDeleting(object sender, GridViewDeleteEventArgs e)
    {

    }

    protected void grvGame_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        wan_Game objGame = new wan_Game();
        // Names are compared case-sensitively, so only lower-case "delete" and "edit" are acted
        // on.
        if (e.CommandName == "delete")
        {
            try
            {
                // A parse failure or delete failure lands in the catch, which shows the failure
                // alert instead of the success alert.
                objGame.DeleteGame(int.Parse(e.CommandArgument.ToString()));
                BindGame();
                Response.Write("<script>alert('数据删除成功！');</script>");
            }
            catch (Exception)
            {
                Response.Write("<script>alert('数据删除失败！');</script>");
            }
        }
        if (e.CommandName == "edit")
        {
            SqlDataReader dr = objGame.GetGameByID(int.Parse(e.CommandArgument.ToString()));
            // nGameID and the text boxes change only when the record is found. A missing id leaves
            // the previous edit state as it was.
            if (dr.Read())
            {
                nGameID = int.Parse(e.CommandArgument.ToString());
                txtGameName.Text = dr["GameName"].ToString();
                txtGameRank.Text = dr["GameRank"].ToString();

                btnEdit.Enabled = true;
            }
            dr.Close();
        }
    }

    protected void grvGame_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        // FindControl returns null on header and footer rows, hence the check.
        LinkButton deleteButton = (LinkButton)e.Row.FindControl("deleteBtn");
        if (deleteButton != null)
        {
            deleteButton.Attributes.Add("onclick", "return confirm('你确定要删除所选择的数据项吗？');");
        }
        if (e.Row.RowType == DataControlRowType.DataRow)
        {
            // The row's previous colour is saved in the page-wide script variable currentcolor so
            // onmouseout can restore it.
            e.Row.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#B9D1F3',this.style.fontWeight='';");
            e.Row.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor,this.style.fontWeight='';");
        }
    }

    protected void btnDelete_Click(object sender, EventArgs e)
    {
        string userids = "";                    		    //定义userids保存所有被选中的 键值
        // Every checked box posts under the name checkboxname, and the values arrive comma-joined,
        // for example "3,7,12".
        userids = Request.Form.Get("checkboxname");

        string sdAdminID = userids;
        string[] arAdminID = sdAdminID.Split(',');                           //将被选中的键值存到arAdminID数组

        wan_Game objGame = new wan_Game();
        try
        {
            // Rows are deleted one at a time. With "3,x", row 3 is deleted, then Convert fails on
            // "x" and the failure alert appears even though one delete already happened.
            for (int i = 0; i < arAdminID.Length; i++)
            {
                objGame.DeleteGame(Convert.ToInt32(arAdminID[i]));
            }
            BindGame();
            Response.Write("<script>alert('数据删除成功！');</script>");
        }
        catch (Exception)
        {
            Response.Write("<script>alert('数据删除失败！');</script>");
        }

    }

    protected void btnEdit_Click(object sender, EventArgs e)
    {
        // Both boxes must be non-empty. A non-numeric rank gets past this check and fails in
        // int.Parse inside the try, showing the failure alert.
        if (txtGameName.Text == "")
        {
            Response.Write("<script>alert('游戏名称不能为空！');</script>");
            return;
        }
        if (txtGameRank.Text == "")
        {
            Response.Write("<script>alert('游戏级别不能为空！');</script>");
            return;
        }

        wan_Game objGame = new wan_Game();
        try
        {
            // nGameID is -1 when no row was loaded for editing in this page's ViewState.
            objGame.UpDateGame(nGameID, txtGameName.Text, int.Parse(txtGameRank.Text));
            BindGame();
            txtGameName.Text = "";
            txtGameRank.Text = "";
            Response.Write("<script>alert('数据修改成功！');</script>");
        }
        catch (Exception)
        {
            Response.Write("<script>alert('数据修改失败！');</script>");
        }
    }

    /// <summary>
    /// Only the form is cleared; nGameID keeps the last loaded id.
    /// </summary>
    protected void btnCancle_Click(object sender, EventArgs e)
    {
        txtGameName.Text = "";
        txtGameRank.Text = "";
        btnEdit.Enabled = false;
    }

    protected void PagerButtonClick(object sender, EventArgs e)
    {
        // Each pager link carries its action in CommandArgument.
        string arg = ((LinkButton)sender).CommandArgument;
        switch (arg)
        {
            case "first":
                grvGame.PageIndex = 0;
                break;
            case "next":
                if (grvGame.PageIndex < grvGame.PageCount - 1)
                {
                    grvGame.PageIndex++;
                }
                break;
            case "prev":
                if (grvGame.PageIndex > 0)
                {
                    grvGame.PageIndex--;
                }
                break;
            case "last":
                grvGame.PageIndex = grvGame.PageCount - 1;
                break;
            // Any other argument is read as a zero-based page index. For example "2" shows the
            // third page.
            default:
                grvGame.PageIndex = Convert.ToInt32(arg);
                break;
        }
        BindGame(); //重新绑定数据
    }

    private void ShowStatsPage()
    {
        // DataSource is the DataView set by BindGame in the same request; it is not kept across
        // postbacks. With a page size of 10 and 23 rows on the second page, the label reads
        // 第2页,共23条/3页.
        labCurrentIndex.Text = "第" + (grvGame.PageIndex + 1) + "页,共" + ((DataView)grvGame.DataSource).Count + "条/" + grvGame.PageCount + "页";
    }

    protected void btnGO_Click(object sender, EventArgs e)
    {
        int GoPage;
        if (int.TryParse(txtGoPage.Text.Trim(), out GoPage))
        {
            int GoIndex = GoPage - 1;
            // Out-of-range or non-numeric input leaves the index unchanged, but the grid is still
            // rebound. With 3 pages, "5" gives index 4, which fails the check.
            if (GoIndex >= 0 && GoIndex < grvGame.PageCount)
            {
                grvGame.PageIndex = GoIndex;
            }
        }
        BindGame();
    }
}
