/*
 * Lists every notice in a paged grid. Each bind reads all notices through wan_Notice, copies them
 * into a DataTable and binds its view, then refreshes the pager label, the paging buttons and the
 * page box. The pager link buttons and the go button only set the grid's page index and then
 * rebind, so every page change reloads the full notice set before the grid shows the chosen page.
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

public partial class AllNotice : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        if (!Page.IsPostBack)
        {
            BindNotice();
        }
    }

    private void BindNotice()
    {
        wan_Notice noticeAdmin = new wan_Notice();

        SqlDataReader noticeReader = noticeAdmin.GetNoticeAll();

        DataTable noticeTable = SQLHelper.ConvertdrTodt(noticeReader);

        // ShowStatsPage casts DataSource back to DataView to read the total row count, so the
        // grid's source has to stay a DataView.
        grvMoveMent.DataSource = noticeTable.DefaultView;
        grvMoveMent.DataBind();

        ShowStatsPage();
        // This runs after DataBind, so the box shows the page the grid settled on, counted from
        // one.
        txtGoPage.Text = (grvMoveMent.PageIndex + 1).ToString();
       
    }




    protected void PagerButtonClick(object sender, EventArgs e)
    {
        string strCommandArg = ((LinkButton)sender).CommandArgument;

        switch (strCommandArg)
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
                // Any other argument is taken as a zero-based page number, so an argument of 2
                // shows the third page.
                grvMoveMent.PageIndex = Convert.ToInt32(strCommandArg);
                break;
        }
        this.BindNotice();
    }
    private void ShowStatsPage()
    {
        // Rows.Count is the number of rows on the current page, so zero means nothing was bound
        // and every paging control is turned off.
        if (grvMoveMent.Rows.Count < 1)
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
        // With page index 1, 25 notices and 3 pages, the label shows page 2, 25 items and 3 pages.
        // The item count comes from the whole view, not only from the visible rows.
        labCurrentIndex.Text = "第" + (grvMoveMent.PageIndex + 1) + "页,共" + ((DataView)grvMoveMent.DataSource).Count + "条/" + grvMoveMent.PageCount + "页";
        btnNext.Enabled = true;
        btnPrev.Enabled = true;
        btnLast.Enabled = true;
        btnFirst.Enabled = true;
        btnGO.Enabled = true;
    }

    protected void btnGO_Click(object sender, EventArgs e)
    {
        AdminSite admin = new AdminSite();
        if (admin.IsNumeric(txtGoPage.Text) && txtGoPage.Text.Trim() != "")
        {
            // The box holds a page number counted from one, so 3 becomes index 2. A value outside
            // 0 to PageCount-1 leaves the index as it was, and the grid is still rebound.
            int PageIndex = int.Parse(txtGoPage.Text.Trim()) - 1;
            if (PageIndex >= 0 && PageIndex < grvMoveMent.PageCount)
                grvMoveMent.PageIndex = PageIndex;
        }
        BindNotice();

    }

    protected string PartSubString(string s)
    {
        // The markup uses this to shorten text. A 25-character string comes back as its first 20
        // characters plus "...", and a string of 20 or fewer characters comes back unchanged.
        if (s.Length > 20)
        {
            return (s.Substring(0, 20) + "...");
        }
        return s;
    }
}
