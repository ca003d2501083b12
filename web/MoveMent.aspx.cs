/*
 * Shows one movement entry, chosen by the numeric id request value. On first load it fills the
 * title, body and date labels from wan_Notice.GetMoveMentByMentID.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

public partial class MoveMent : System.Web.UI.Page
{
    protected Label labMoveMentTitle;
    protected Label labMoveMentBody;
    protected Label labDate;

    private int nMoveMentID = -1;
    protected void Page_Load(object sender, EventArgs e)
    {
        // Request.Params also searches form, cookie and server variables, not only the query
        // string. A non-numeric value returns early and leaves the labels without data.
        if (Request.Params["id"] != null)
        {
            if (!int.TryParse(Request.Params["id"].ToString(), out nMoveMentID))
            {
                return;
            }
            if (!Page.IsPostBack)
            {
                BindMoveMent();
            }
        }
    }
    private void BindMoveMent()
    {
        wan_Notice notice = new wan_Notice();
        System.Data.SqlClient.SqlDataReader dr = notice.GetMoveMentByMentID(nMoveMentID);
        if (dr.Read())
        {
            labMoveMentTitle.Text = dr["MoveMentTitle"].ToString();
            labMoveMentBody.Text = dr["MoveMentBody"].ToString();
            // Converts the stored value through a string and shows only the date part, in the
            // server culture's short format.
            labDate.Text = DateTime.Parse(dr["MoveMentTime"].ToString()).ToShortDateString();
        }
        dr.Close(); 
    }
}
