/*
 * Lists wan_Message rows joined to wan_Game in a paged grid. When the URL carries a numeric id, it
 * also shows that message's details in panMessage. Messages can be deleted one at a time from the
 * grid or in bulk from posted checkboxes. Page_Load returns when admin_NoTop(false) is true and
 * redirects unless AdminRole(2002) passes. BindMessage stores the list query in Session["str"],
 * and the pager and delete handlers rebind from it through GridView_BindPage. panMessage is hidden
 * at the start of every request and shown only when ShowMessage finds a row.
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

public partial class Admin_MessageOrder : System.Web.UI.Page
{
    /// <summary>
    /// -1 means no message is selected. The value lives only for the current request.
    /// </summary>
    private int nMessageID = -1;
    private AdminSite Admin_SQL = new AdminSite();
    private string str = "";
    protected void Page_Load(object sender, EventArgs e)
    {
        // Hiding the panel first means it shows only in a response where ShowMessage found the
        // row, and any postback hides it again.
        panMessage.Visible = false;
        UserSite UserSite_ID = new UserSite();
        if (UserSite_ID.admin_NoTop(false))
        {
            return;
        }

        AdminSite Admin_SQL = new AdminSite();
        if (!Admin_SQL.AdminRole(2002))
        {
            Response.Redirect("Error.aspx");
            return;
        }

        if (!Page.IsPostBack)
        {
            // The bulk delete button runs the client function slcNo_click and posts only if that
            // function returns true.
            btnDelete.Attributes["onclick"] = "return slcNo_click();";
            BindMessage();
            if (Request.QueryString["id"] != null)
            {
                // A non-numeric id leaves the grid bound and skips the detail panel.
                if (!int.TryParse(Request.QueryString["id"].ToString(), out nMessageID))
                {
                    return;
                }
                ShowMessage(nMessageID);
            }
        }
    }

    private void BindMessage()
    {
        // Because of the inner join, a message whose GameID has no wan_Game row is not listed.
        Session["str"] = "SELECT wan_Message.MessageID,wan_Message.MessageLine,wan_Message.MessageQQ,wan_Message.MessageTime,wan_Game.GameName FROM wan_Message INNER JOIN wan_Game ON wan_Game.GameID=wan_Message.GameID";
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvMessage, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }

    private void ShowMessage(int nMessageID)
    {
        AdminSite objSite = new AdminSite();
        // The id is an int from TryParse. It is quoted in the text but still compared to
        // MessageID.
        string sqlstr = "SELECT wan_Message.*,wan_Game.GameName FROM wan_Message INNER JOIN wan_Game ON wan_Game.GameID=wan_Message.GameID WHERE MessageID='" + nMessageID + "'";
        SqlDataReader reader = objSite.Data_Reader(sqlstr);
        if (reader.Read())
        {
            labMessageID.Text = reader["MessageID"].ToString();
            labMessageLine.Text = reader["MessageLine"].ToString();
            labGameName.Text = reader["GameName"].ToString();
            labQQ.Text = reader["MessageQQ"].ToString();
            labOrder.Text = reader["MessageOrder"].ToString();
            labPhone.Text = reader["MessagePhone"].ToString();
            labTime.Text = reader["MessageTime"].ToString();
            panMessage.Visible = true;
        }
        // The reader is closed whether or not a row was found.
        reader.Close();
    }

    protected void FistPage_Click(object sender, EventArgs e)
    {
        grvMessage.PageIndex = 0;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvMessage, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    protected void PrevPage_Click(object sender, EventArgs e)
    {
        // On the first page the click is ignored.
        if (grvMessage.PageIndex > 0)
        {
            grvMessage.PageIndex = grvMessage.PageIndex - 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvMessage, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }
    protected void NextPage_Click(object sender, EventArgs e)
    {
        // Moves forward only while a later page exists.
        if (grvMessage.PageIndex < grvMessage.PageCount - 1)
        {
            grvMessage.PageIndex = grvMessage.PageIndex + 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvMessage, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }
    protected void LastPage_Click(object sender, EventArgs e)
    {
        grvMessage.PageIndex = grvMessage.PageCount - 1;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvMessage, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    protected void GoToPage_Click(object sender, EventArgs e)
    {
        int initialPageNumber = 0;
        // Same clamping as the role page: with 3 pages, "12" gives index 2 and non-numeric input
        // gives index 0.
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
        else if (initialPageNumber > grvMessage.PageCount)
        {
            initialPageNumber = grvMessage.PageCount;
        }
        grvMessage.PageIndex = initialPageNumber - 1;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvMessage, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }

    protected void btnDelete_Click(object sender, EventArgs e)
    {
        string str = "";
        // Checkboxes sharing this name post their checked values as one comma-joined field, so
        // "3,7" deletes message 3 and then message 7.
        str = Request.Form.Get("checkboxname");
        string[] arr = str.Split(',');
        int i = 0;
        try
        {
            // A value that fails int.Parse stops the loop after the earlier deletes have run. The
            // exception is rethrown wrapped, so the rebind and the success alert are skipped.
            for (i = 0; i < arr.Length; i++)
            {
                Admin_SQL.SQL_Execute("DELETE wan_Message WHERE MessageID=" + int.Parse(arr[i]));
            }
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvMessage, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            Response.Write("<script>alert('数据删除成功！');</script>");
        }
        catch (Exception e1)
        {
            throw new Exception(e1.Message, e1);
        }
    }

    protected void grvMessage_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        if (e.Row.RowType == DataControlRowType.DataRow)
        {
            // Hovering saves the row's background in the page-level script variable currentcolor
            // and highlights the row; mouseout restores the saved color.
            e.Row.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#E4E4E4',this.style.fontWeight='';");
            e.Row.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor,this.style.fontWeight='';");
        }
        // FindControl runs for every row type, and the null check skips rows without deleteBtn,
        // such as the header.
        LinkButton deleteBtn = (LinkButton)e.Row.FindControl("deleteBtn");
        if (deleteBtn != null)
        {
            deleteBtn.Attributes.Add("onclick", "return confirm('你确定要删除所选择的数据项吗？');");
        }
    }

    /// <summary>
    /// Left empty because the grid's built-in "delete" command also raises RowDeleting. The actual
    /// delete happens in grvMessage_RowCommand.
    /// </summary>
    protected void grvMessage_RowDeleting(object sender, GridViewDeleteEventArgs e)
    {

    }
    protected void grvMessage_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        // TryParse leaves 0 when the argument is not a number. The statement is built for every
        // command but runs only for "delete".
        int nDeleteID;
        int.TryParse(e.CommandArgument.ToString(), out nDeleteID);
        str = "DELETE wan_Message WHERE MessageID=" + nDeleteID;
        if (e.CommandName == "delete")
        {
            try
            {
                Admin_SQL.SQL_Execute(str);
                Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvMessage, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
                Response.Write("<script>alert('数据删除成功！');</script>");
            }
            catch (Exception)
            {
                // A failed single delete shows an alert instead of throwing, unlike the bulk
                // delete.
                Response.Write("<script>alert('数据删除失败！');</script>");
            }
        }
    }
    protected void linkClose_Click(object sender, EventArgs e)
    {
        // This only affects the current response. The next load hides the panel anyway, because
        // nMessageID is not kept.
        panMessage.Visible = false;
        nMessageID = -1;
    }
}
