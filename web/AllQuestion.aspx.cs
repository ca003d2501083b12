/*
 * Shows the help questions from wan_Help.GetHelp in grvMoveMent with first, prev, next and last
 * links and a go-to box. Page_Load binds only on the first request; every pager postback sets
 * PageIndex and calls BindQuestion again. BindQuestion binds a DataView built from the reader,
 * then ShowStatsPage enables or disables the pager from the bound rows.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class AllQuestion : System.Web.UI.Page
{
    /// <summary>
    /// 页面载入
    /// </summary>
    protected void Page_Load(object sender, EventArgs e)
    {
        if (!Page.IsPostBack)
        {
            BindQuestion();
        }
    }

    /// <summary>
    /// Binds the help questions from GetHelp. The list is reloaded on every
    /// bind because the grid keeps no data.
    /// </summary>
    private void BindQuestion()
    {
        wan_Help help = new wan_Help();
        System.Data.SqlClient.SqlDataReader dr = help.GetHelp();
        System.Data.DataTable dt = SQLHelper.ConvertdrTodt(dr);

        grvMoveMent.DataSource = dt.DefaultView;
        grvMoveMent.DataBind();

        ShowStatsPage();
        // The box shows the page 1-based, so PageIndex 0 appears as 1.
        txtGoPage.Text = (grvMoveMent.PageIndex + 1).ToString();
    }
    protected void PagerButtonClick(object sender, EventArgs e)
    {
        string arg = ((LinkButton)(sender)).CommandArgument;
        switch (arg)
        {
            case "first":
                grvMoveMent.PageIndex = 0;
                break;
            case "next":
                // Next and prev stop at the last and first page rather than wrapping; first and
                // last jump straight there.
                if (grvMoveMent.PageIndex < grvMoveMent.PageCount - 1)
                {
                    grvMoveMent.PageIndex += 1;
                }
                break;
            case "prev":
                if (grvMoveMent.PageIndex > 0)
                {
                    grvMoveMent.PageIndex -= 1;
                }
                break;
            case "last":
                grvMoveMent.PageIndex = grvMoveMent.PageCount - 1;
                break;
            default:
                // A non-keyword argument is taken as a zero-based page index, as "0" for the first
                // page.
                grvMoveMent.PageIndex = Convert.ToInt32(arg);
                break;
        }
        BindQuestion();
    }
    /// <summary>
    /// 显示分页控件及当前状态
    /// </summary>
    private void ShowStatsPage()
    {
        // Rows.Count covers only the rows of the current page. With none, every pager control is
        // disabled and the label is hidden.
        if (grvMoveMent.Rows.Count < 1)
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
            // The cast works because BindQuestion set DataSource to a DataView; its Count is the
            // total of all rows, not just this page.
            labCurrentIndex.Text = "第" + (grvMoveMent.PageIndex + 1) + "页,共" + ((DataView)grvMoveMent.DataSource).Count + "条" + "/" + grvMoveMent.PageCount + "页";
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
            // Trimmed and shifted to zero-based, so "1" means index 0; numbers past PageCount are
            // ignored and the current page is rebound.
            int pageIndex = int.Parse(txtGoPage.Text.Trim()) - 1;
            if (pageIndex >= 0 && pageIndex < grvMoveMent.PageCount)
            {
                grvMoveMent.PageIndex = pageIndex;
            }
        }
        BindQuestion();
    }
    protected string PartSubString(string s)
    {
        // Longer than 20 characters is cut to 20 plus "...", and shorter strings return unchanged.
        if (s.Length > 20)
        {
            return s.Substring(0, 20) + "...";
        }
        return s;
    }
}
