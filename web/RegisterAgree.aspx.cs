/*
 * Fills the registration agreement page on the first load. It puts the company name from
 * wan_Company.GetCompanyName into two labels and the AgreeBody text from wan_Agree.GetAgreeSecond
 * into labServerAgree, taking only the first row of each reader.
 */
using System;
using System.Web;
using System.Web.SessionState;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;
///
/// 注册说明
///

public partial class RegisterAgree : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        if (!this.IsPostBack)
        {
            wan_Company myCompany = new wan_Company();
            SqlDataReader myReader = myCompany.GetCompanyName();
            if (myReader.Read())
            {
                // The same company name appears in two places on the page.
                this.labCompany.Text = myReader["CompanyName"].ToString();
                this.labCompanyName1.Text = myReader["CompanyName"].ToString();

            }
            myReader.Close();

            wan_Agree agree = new wan_Agree();
            // With no agreement row, labServerAgree keeps its markup text.
            SqlDataReader agreeReader = agree.GetAgreeSecond();
            if (agreeReader.Read())
            {
                labServerAgree.Text = agreeReader["AgreeBody"].ToString();
            }
            agreeReader.Close();
        }

    }
}
