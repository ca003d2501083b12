/*
 * Shows the agreement text from wan_Agree.GetAgreeThird in labGameOrder, set on first load only.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class GameOrder : System.Web.UI.Page
{
    protected Label labGameOrder;

    protected void Page_Load(object sender, EventArgs e)
    {
        if (!Page.IsPostBack)
        {
            BindGameOrder();
        }
    }
    private void BindGameOrder()
    {
        wan_Agree agree = new wan_Agree();
        System.Data.SqlClient.SqlDataReader dr = agree.GetAgreeThird();
        // Only the first row is read; if no row comes back, the label keeps its markup text.
        if (dr.Read())
        {
            labGameOrder.Text = dr["AgreeBody"].ToString();
        }
        dr.Close();
    }
}
