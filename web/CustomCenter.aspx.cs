/*
 * Fills the customer-service page on the first load only. It binds the list of QQ contacts from
 * Users.GetCustomQQ to dlCustom and copies the company contact fields from the first row of
 * wan_Company.GetCompany into labels.
 */
using System;
using System.Data.SqlClient;
using System.Web;
using System.Web.SessionState;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

///
/// 客服中心
///


public partial class CustomCenter : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        // Postbacks skip both bindings.
        if (!this.IsPostBack)
        {
            this.BindCustomQQ();
            this.BindCompany();
        }
    }

    /// 绑定QQ号码

    private void BindCustomQQ()
    {
        Users myUsers = new Users();
        SqlDataReader myReader = myUsers.GetCustomQQ();

        // The list binds straight to the open reader; DataBind reads it through, so it is closed
        // only afterward.
        this.dlCustom.DataSource = myReader;
        this.dlCustom.DataBind();
        myReader.Close();
    }
    private void BindCompany()
    {
        wan_Company myCompany = new wan_Company();
        SqlDataReader myReader = myCompany.GetCompany();
        // With no company row, the labels keep whatever text the markup gives them.
        if (myReader.Read())
        {
            this.labCompanyName.Text = myReader["CompanyName"].ToString();
            this.labCompanyAddress.Text = myReader["CompanyAddress"].ToString();
            this.labCompanyPost.Text = myReader["CompanyPost"].ToString();
            this.labCompanyPhone.Text = myReader["CompanyPhone"].ToString();
            this.labCompanyFax.Text = myReader["CompanyFax"].ToString();
            this.labCompanyEmail.Text = myReader["CompanyEmail"].ToString();
            this.labCompanyQQ.Text = myReader["CompanyQQ"].ToString();
        }
        myReader.Close();
    }
}
