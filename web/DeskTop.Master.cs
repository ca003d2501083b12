/*
 * Master layout shared by the content pages. On every request it binds the notice list and the
 * top-five help list and sets the head title. The logo, the Literal1 text and the head inner HTML
 * come from AdminSite and wan_Company on first load only. Each data reader is closed as soon as
 * its data has been used.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class DeskTop : System.Web.UI.MasterPage
{
    protected HtmlHead mycss;
    protected Image img;
    protected UserLogin user;
    protected DataList dlNotice;
    protected DataList dlHelp;
    protected ContentPlaceHolder CenterContent;
    protected Literal Literal1;
    protected HtmlForm form1;

    protected void Page_Load(object sender, EventArgs e)
    {
        // These calls run before the postback check, so both lists are rebound on postbacks too.
        BinddlNotice();
        BinddlHelp();
        AdminSite site = new AdminSite();
        if (!Page.IsPostBack)
        {
            wan_Company company = new wan_Company();
            System.Data.SqlClient.SqlDataReader dr = company.GetCompanyLogo();
            if (dr.Read())
            {
                img.ImageUrl = "~" + dr["Url"].ToString();
            }
            dr.Close();

            Literal1.Text = site.WriteWWW();
            mycss.InnerHtml = site.GetCssPass();
        }
        mycss.Title = site.GetTitle();
    }
    private void BinddlNotice()
    {
        wan_Notice notice = new wan_Notice();
        System.Data.SqlClient.SqlDataReader dr = notice.GetNotice();
        dlNotice.DataSource = dr;
        dlNotice.DataBind();
        dr.Close();
    }
    private void BinddlHelp()
    {
        wan_Help help = new wan_Help();
        System.Data.SqlClient.SqlDataReader dr = help.GetHelpTop5();
        dlHelp.DataSource = dr;
        dlHelp.DataBind();
        dr.Close();
    }
    protected string PartSubString(string s)
    {
        // Shortens text for the side lists: "ABCDEFGHIJKL" becomes "ABCDEFGHIJ...", and text of 10
        // characters or fewer is returned as is.
        if (s.Length > 10)
        {
            return s.Substring(0, 10) + "...";
        }
        else
            return s;
    }
}
