/*
 * Site information page: on first load it shows CompanyInfo and CompanyPhone from the first row of
 * wan_Company.GetCompany, and leaves both labels untouched when no row comes back.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class WebSiteInfo : System.Web.UI.Page
{
    protected Label labWeb;
    protected Label labPhone;

    protected void Page_Load(object sender, EventArgs e)
    {
        if (!Page.IsPostBack)
        {
            wan_Company company = new wan_Company();
            System.Data.SqlClient.SqlDataReader dr = company.GetCompany();
            if (dr.Read())
            {
                // Reads the same row as Relationship.aspx, but uses only these two columns.
                labWeb.Text = dr["CompanyInfo"].ToString();
                labPhone.Text = dr["CompanyPhone"].ToString();
            }
            dr.Close();
        }
    }
}
