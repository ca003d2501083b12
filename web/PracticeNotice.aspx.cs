/*
 * Lists the notices of one practice, chosen by the id query value, in grvNotice with a hand-made
 * pager. Page_Load sets the heading from the name value and parses id on every request. Because
 * Page_Load runs before the pager handlers on a postback, they see the same nPracticeID.
 * BindPrNotice reloads and binds the notices on the first request and after each pager action,
 * then updates the pager through ShowStatsPage and refreshes txtGoPage.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class PracticeNotice : System.Web.UI.Page
{
    /// <summary>
    /// Reassigned from the query string in each Page_Load; int.TryParse leaves it 0 when id is
    /// missing or not a number.
    /// </summary>
    private int nPracticeID = -1;
    protected void Page_Load(object sender, EventArgs e)
    {
        if (Request.QueryString["id"] != null && Request.QueryString["name"] != null)
        {
            // The heading needs both id and name; only name is shown, HTML-encoded and followed by
            // a fixed suffix.
            labName.Text = HttpUtility.HtmlEncode(Request.QueryString["name"].ToString()) + "公告";
        }
        if (!int.TryParse(Request.QueryString["id"], out nPracticeID))
        {
            // On a first request with an unparsable id, nothing is bound and the grid stays empty.
            return;
        }
        if (!Page.IsPostBack)
        {
            BindPrNotice();
        }
    }

    private void BindPrNotice()
    {
        wan_Notice infomation = new wan_Notice();
        System.Data.SqlClient.SqlDataReader dr = infomation.GetPracticeNoticeByPracticeID(nPracticeID);
        System.Data.DataTable dt = SQLHelper.ConvertdrTodt(dr);

        grvNotice.DataSource = dt.DefaultView;
        grvNotice.DataBind();

        ShowStatsPage();
        txtGoPage.Text = (grvNotice.PageIndex + 1).ToString();
    }
    protected void PagerButtonClick(object sender, EventArgs e)
    {
        string arg = ((LinkButton)(sender)).CommandArgument;
        switch (arg)
        {
            case "first":
                grvNotice.PageIndex = 0;
                break;
            case "next":
                if (grvNotice.PageIndex < grvNotice.PageCount - 1)
                {
                    grvNotice.PageIndex += 1;
                }
                break;
            case "prev":
                if (grvNotice.PageIndex > 0)
                {
                    grvNotice.PageIndex -= 1;
                }
                break;
            case "last":
                grvNotice.PageIndex = grvNotice.PageCount - 1;
                break;
            default:
                // Other arguments are used directly as zero-based page indexes.
                grvNotice.PageIndex = Convert.ToInt32(arg);
                break;
        }
        BindPrNotice();
    }
    /// <summary>
    /// 显示分页控件及当前状态
    /// </summary>
    private void ShowStatsPage()
    {
        // Only the current page's rows are counted here, so an empty notice list disables the
        // whole pager.
        if (grvNotice.Rows.Count < 1)
        {
            btnFirst.Enabled = false;
            btnLast.Enabled = false;
            btnPrev.Enabled = false;
            btnNext.Enabled = false;
            labCurrentIndex.Visible = false;
            btnGO.Enabled = false;
        }
        else
        {
            labCurrentIndex.Visible = true;
            // The count comes from the DataView bound in BindPrNotice, so it is the total number
            // of notices, not this page's rows.
            labCurrentIndex.Text = "第" + (grvNotice.PageIndex + 1) + "页,共" + ((DataView)grvNotice.DataSource).Count + "条" + "/" + grvNotice.PageCount + "页";
            btnNext.Enabled = true;
            btnPrev.Enabled = true;
            btnLast.Enabled = true;
            btnFirst.Enabled = true;
            btnGO.Enabled = true;
        }
    }
    protected void btnGO_Click(object sender, EventArgs e)
    {
        AdminSite admin = new AdminSite();
        if (admin.IsNumeric(txtGoPage.Text) && txtGoPage.Text.Trim() != "")
        {
            // "1" maps to index 0. Out-of-range numbers keep the current page, and the rebind
            // writes it back into txtGoPage.
            int pageIndex = int.Parse(txtGoPage.Text.Trim()) - 1;
            if (pageIndex >= 0 && pageIndex < grvNotice.PageCount)
            {
                grvNotice.PageIndex = pageIndex;
            }
        }
        BindPrNotice();
    }
}
