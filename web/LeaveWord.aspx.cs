/*
 * Shows guestbook messages in a GridView that pages them in memory, and lets a visitor post a new
 * message. Each bind puts the rows from GetLeaveWord into a DataTable wrapped in a DataSet, and
 * ShowStatsPage reads that DataSet back for the total count. The paging handlers change PageIndex
 * first and then rebind. Posting adds a row, clears the form, rebinds and then redirects to a
 * message page.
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


public partial class LeaveWord : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        // Binding happens only on the first load. On a postback the handlers rebind after they
        // change PageIndex.
        if (!Page.IsPostBack)
        {
            BindLeaveWord();
        }

    }

    private void BindLeaveWord()
    {
        wan_LeaveWord leaveWord = new wan_LeaveWord();
        SqlDataReader dr = leaveWord.GetLeaveWord();
        DataTable dt = SQLHelper.ConvertdrTodt(dr);
        // ShowStatsPage casts DataSource back to DataSet and reads Tables[0], so binding a
        // different source type would break that cast.
        DataSet ds = new DataSet();
        ds.Tables.Add(dt);

        grvLeaveWord.DataSource = ds;
        grvLeaveWord.DataBind();

        ShowStatsPage();
        txtGoPage.Text = (grvLeaveWord.PageIndex + 1).ToString();
    }


    protected void btnLoad_Click(object sender, EventArgs e)
    {
        // Nickname, title and body are each required (message 7 names all three).
        if (txtNickName.Text == "" || txtLeaveTitle.Text == "" || txtLeaveBody.Text == "")
        {
            // This redirect ends the request before the add below runs, because it sits outside
            // the try block.
            Response.Redirect("~/Error/Msg.aspx?ErrorUrl=7");
        }

        wan_LeaveWord leaveWord = new wan_LeaveWord();
        try
        {
            leaveWord.AddLeaveWord(txtNickName.Text, txtEmail.Text, txtQQ.Text, txtLeaveTitle.Text, txtLeaveBody.Text);
            txtNickName.Text = "";
            txtLeaveTitle.Text = "";
            txtLeaveBody.Text = "";
            txtQQ.Text = "";
            txtEmail.Text = "";
            BindLeaveWord();
            // Redirect aborts the thread with ThreadAbortException. The handler below rethrows it
            // so the success redirect is not caught and turned into the failure page.
            Response.Redirect("~/Error/Msg.aspx?ErrorUrl=4");
        }
        catch (System.Threading.ThreadAbortException)
        {
            throw;
        }
        catch (Exception)
        {
            // Any other exception from the add or the rebind goes to message 5. The form fields
            // are cleared only after a successful add.
            Response.Redirect("~/Error/Msg.aspx?ErrorUrl=5");
        }
    }
    protected void btnCancle_Click(object sender, EventArgs e)
    {
        txtNickName.Text = "";
        txtLeaveTitle.Text = "";
        txtLeaveBody.Text = "";
        txtQQ.Text = "";
        txtEmail.Text = "";
    }

    protected void PagerButtonClick(object sender, EventArgs e)
    {
        string strCommandArg = ((LinkButton)sender).CommandArgument;

        switch (strCommandArg)
        {
            case "first":
                grvLeaveWord.PageIndex = 0;
                break;

            case "next":
                if (grvLeaveWord.PageIndex < grvLeaveWord.PageCount - 1)
                    grvLeaveWord.PageIndex += 1;
                break;

            case "prev":
                if (grvLeaveWord.PageIndex > 0)
                    grvLeaveWord.PageIndex -= 1;
                break;

            case "last":
                // PageCount comes from the last bind, so "last" goes to the final page as it was
                // counted then.
                grvLeaveWord.PageIndex = grvLeaveWord.PageCount - 1;
                break;

            default:
                // Any other argument is a 0-based page index, and a non-numeric one throws.
                grvLeaveWord.PageIndex = Convert.ToInt32(strCommandArg);
                break;
        }
        this.BindLeaveWord();
    }
    private void ShowStatsPage()
    {
        // With no rows, every pager control is disabled and the label is hidden. Otherwise all of
        // them are enabled, including Prev on the first page, because its handler checks the
        // bounds itself.
        if (grvLeaveWord.Rows.Count < 1)
        {
            btnFirst.Enabled = false;
            btnLast.Enabled = false;
            btnPrev.Enabled = false;
            btnNext.Enabled = false;
            labCurrentIndex.Visible = false;
            btnGO.Enabled = false;
            return;
        }
        labCurrentIndex.Visible = true;
        // For example, page index 1 of 3 with 25 messages reads 第2页,共25条/3页.
        labCurrentIndex.Text = "第" + (grvLeaveWord.PageIndex + 1) + "页,共" + ((DataSet)grvLeaveWord.DataSource).Tables[0].Rows.Count + "条/" + grvLeaveWord.PageCount + "页";
        btnNext.Enabled = true;
        btnPrev.Enabled = true;
        btnLast.Enabled = true;
        btnFirst.Enabled = true;
        btnGO.Enabled = true;
    }

    protected void btnGO_Click(object sender, EventArgs e)
    {
        int PageIndex;
        // TryParse returns false on bad input, so it never throws. The value is 1-based, and
        // out-of-range numbers keep the current page.
        if (txtGoPage.Text.Trim() != "" && int.TryParse(txtGoPage.Text.Trim(), out PageIndex))
        {
            PageIndex -= 1;
            if (PageIndex >= 0 && PageIndex < grvLeaveWord.PageCount)
                grvLeaveWord.PageIndex = PageIndex;
        }
        BindLeaveWord();

    }
}
