/*
 * Shows the agreement text on first load. It reads the first row from GetAgree and puts its
 * AgreeBody into the label; when there is no row, the label keeps its markup text.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

public partial class DOrder : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        if (!Page.IsPostBack)
        {
            wan_Agree agree = new wan_Agree();
            SqlDataReader dr = agree.GetAgree();
            if (dr.Read())
            {
                labAgree.Text = dr["AgreeBody"].ToString();
            }
            dr.Close();
        }

    }
}
