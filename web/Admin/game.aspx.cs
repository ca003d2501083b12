/*
 * Shows each game's share of the combined GameNum in wan_Game. On the first request, after the
 * admin and role 1006 checks, Page_Load sums GameNum into Session["sum"]. It then runs the same
 * query again to bind Repeater1. Repeater1_ItemDataBound divides each row's GameNum by that sum
 * and writes the result as a percentage.
 */
using System;
using System.Data;
using System.Configuration;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

public partial class Admin_game : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite User = new UserSite();
        if (User.admin_NoTop(false))
        {
            return;
        }

        AdminSite adm = new AdminSite();
        if (!adm.AdminRole(1006))
        {
            Response.Redirect("Error.aspx");
            return;
        }
        if (!Page.IsPostBack)
        {
            SqlConnection conn = new SqlConnection(ConfigurationManager.ConnectionStrings["SQLCONNECTIONSTRING"].ToString());
            SqlCommand cmd = new SqlCommand();
            cmd.Connection = conn;
            cmd.CommandText = "select GameName,GameNum from wan_Game order by GameID desc";
            if (conn.State == ConnectionState.Closed)
                conn.Open();
            SqlDataReader sdr = cmd.ExecuteReader();
            Session["sum"] = 0;
            while (sdr.Read())
            {
                Session["sum"] = int.Parse(Session["sum"].ToString()) + int.Parse(sdr["GameNum"].ToString());
            }
            // A zero total becomes 1, so the division in Repeater1_ItemDataBound is never by zero.
            if (int.Parse(Session["sum"].ToString()) == 0)
            {
                Session["sum"] = 1;
            }
            sdr.Close();
            // A SqlDataReader only moves forward, so the query runs a second time to feed the
            // repeater.
            sdr = cmd.ExecuteReader();
            if (sdr.HasRows)
            {
                Repeater1.DataSource = sdr;
                Repeater1.DataBind();
            }
            sdr.Close();
            conn.Close();
        }
    }
    protected void Repeater1_ItemDataBound(object sender, RepeaterItemEventArgs e)
    {
        if (e.Item.ItemType == ListItemType.AlternatingItem || e.Item.ItemType == ListItemType.Item)
        {
            Literal li = new Literal();
            Label bi = new Label();
            bi = (Label)e.Item.FindControl("bi");
            li = (Literal)e.Item.FindControl("Wid");
            // Binding a SqlDataReader gives each item a DbDataRecord, which is why this cast
            // holds. For example, with counts 30 and 10 the sum is 40, so the first row shows 0.75
            // formatted with "p": 75 percent in the current culture's format.
            System.Data.Common.DbDataRecord row = (System.Data.Common.DbDataRecord)e.Item.DataItem;
            double precent = (Convert.ToDouble(row["GameNum"].ToString())) / (Convert.ToDouble(Session["sum"].ToString()));
            li.Text = precent.ToString("p");
            precent = (Convert.ToDouble(row["GameNum"].ToString())) / (Convert.ToDouble(Session["sum"].ToString()));
            bi.Text = precent.ToString("p");
        }
    }
}
