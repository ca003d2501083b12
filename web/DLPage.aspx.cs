/*
 * Shows one studio's page for the integer ID in the query string. Page_Load parses the ID into
 * nPracticeID. On the first request, ShowName, ShowPractice, BindNotice and BindBusiness each
 * fetch their own reader for that ID, fill controls and close the reader. The four helpers share
 * only nPracticeID, so their order does not matter. A missing or non-integer ID returns before any
 * binding, and postbacks bind nothing.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data.SqlClient;

/// <summary>
/// 代练工作室主页: the studio's details, its notices and its approved orders.
/// </summary>
public partial class DLPage : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        if (Request.QueryString["ID"] != null)
        {
            // On failure TryParse writes 0, not -1, into nPracticeID, but the return means the
            // value is never used.
            if (!int.TryParse(Request.QueryString["ID"].ToString(), out nPracticeID))
            {
                return;
            }
            if (!this.IsPostBack)
            {
                ShowName();
                ShowPractice();
                BindNotice();
                BindBusiness();
            }
        }
    }

    private void ShowName()
    {
        wan_Company myCompany = new wan_Company();
        SqlDataReader myReader = myCompany.GetPracticeName(nPracticeID);
        // panPractice is made visible only when a name row exists for the ID.
        if (myReader.Read())
        {
            string name = myReader["PracticeName"].ToString();
            labPracticeName.Text = HttpUtility.HtmlEncode(name);
            // The name is HTML-encoded for the label but URL-encoded for the links, so a name with
            // spaces or & stays one query value.
            hlNotice.NavigateUrl = "~/PracticeNotice.aspx?id=" + nPracticeID + "&name=" + HttpUtility.UrlEncode(name);
            hlOrder.NavigateUrl = "~/Order.aspx?ID=" + nPracticeID + "&Name=" + HttpUtility.UrlEncode(name);
            panPractice.Visible = true;
        }
        myReader.Close();
    }

    private void ShowPractice()
    {
        wan_Game game = new wan_Game();
        SqlDataReader dr = game.GetPracticeByID(nPracticeID);
        if (dr.Read())
        {
            labAddress.Text = HttpUtility.HtmlEncode(dr["AddressName"].ToString());
            labSimple.Text = HttpUtility.HtmlEncode(dr["PracticeSimple"].ToString());
            labIntro.Text = dr["PracticeIntro"].ToString();
            labQQ.Text = HttpUtility.HtmlEncode(dr["PracticeQQ"].ToString());
            labPhone.Text = HttpUtility.HtmlEncode(dr["PracticePhone"].ToString());
            labMobile.Text = HttpUtility.HtmlEncode(dr["PracticeMobile"].ToString());
            labEmail.Text = HttpUtility.HtmlEncode(dr["PracticeEmail"].ToString());
            labCreateTime.Text = Convert.ToDateTime(dr["CreateTime"].ToString()).ToShortDateString();
            if (dr["PracticeUrl"].ToString() != "")
            {
                // Backslashes become slashes and leading slashes are trimmed, so "upload\a.jpg"
                // and "/upload/a.jpg" both give "~/upload/a.jpg". An empty path skips this branch,
                // so imgPractice is not made visible.
                imgPractice.ImageUrl = "~/" + dr["PracticeUrl"].ToString().Replace("\\", "/").TrimStart('/');
                imgPractice.Visible = true;
            }
        }
        dr.Close();
    }

    private void BindNotice()
    {
        wan_Company myCompany = new wan_Company();
        SqlDataReader dr = myCompany.GetPracticeNotice(nPracticeID);
        dlPrNotice.DataSource = dr;
        dlPrNotice.DataBind();
        dr.Close();
    }

    private void BindBusiness()
    {
        wan_Business business = new wan_Business();
        SqlDataReader dr = business.GetBusinessByPracticeID(nPracticeID);
        grvBusiness.DataSource = dr;
        grvBusiness.DataBind();
        dr.Close();
    }

    #region 属性
    /// <summary>
    /// Stays -1 until Page_Load parses the ID. Each request gets a new page instance, so the value
    /// never carries over between requests.
    /// </summary>
    private int nPracticeID = -1;
    #endregion
}
