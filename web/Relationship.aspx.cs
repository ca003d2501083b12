/*
 * Contact page. On first load it copies the company name, address, post, phone, fax, email and QQ
 * from wan_Company.GetCompany into seven labels, then closes the reader.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Relationship : System.Web.UI.Page
{
    protected Label labCompanyName;
    protected Label labCompanyAddress;
    protected Label labCompanyPost;
    protected Label labCompanyPhone;
    protected Label labCompanyFax;
    protected Label labCompanyEmail;
    protected Label labCompanyQQ;

    protected void Page_Load(object sender, EventArgs e)
    {
        if (!Page.IsPostBack)
        {
            BindCompany();
        }
    }
    private void BindCompany()
    {
        wan_Company company = new wan_Company();
        System.Data.SqlClient.SqlDataReader dr = company.GetCompany();
        // Only the first row is read. With no row, every label keeps its markup text.
        if (dr.Read())
        {
            labCompanyName.Text = dr["CompanyName"].ToString();
            labCompanyAddress.Text = dr["CompanyAddress"].ToString();
            labCompanyPost.Text = dr["CompanyPost"].ToString();
            labCompanyPhone.Text = dr["CompanyPhone"].ToString();
            labCompanyFax.Text = dr["CompanyFax"].ToString();
            labCompanyEmail.Text = dr["CompanyEmail"].ToString();
            labCompanyQQ.Text = dr["CompanyQQ"].ToString();
        }
        dr.Close();
    }
}
