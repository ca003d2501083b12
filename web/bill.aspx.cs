/*
 * Shows the invoice notes by copying AgreeBody from the first row of wan_Agree.GetAgreeForth into
 * labBill, only on the first load.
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
/// 发票说明
///

public partial class Bill : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        if (!this.Page.IsPostBack)
        {
            BindBill();
        }
    }

    private void BindBill()
    {
        wan_Agree myAgree = new wan_Agree();
        // With no row, labBill keeps its markup text; the reader is closed either way.
        SqlDataReader myReader = myAgree.GetAgreeForth();
        if (myReader.Read())
        {
            this.labBill.Text = myReader["AgreeBody"].ToString();
        }
        myReader.Close();
    }
}
