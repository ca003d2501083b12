/*
 * Shows one recruitment entry, chosen by the id query-string value, and puts the company name into
 * labCompany on the first load. ShowJoin reads the entry's title, body and time through
 * wan_Join.GetJoinByID using the nJoinID field.
 */
using System;


using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

using System.Data.SqlClient;


public partial class Join : System.Web.UI.Page
{

    protected void Page_Load(object sender, EventArgs e)
    {
        // A non-integer id returns at once, so that request also skips the company-name lookup
        // below.
        if (Request.QueryString["id"] != null)
        {
            if (!int.TryParse(Request.QueryString["id"].ToString(), out nJoinID))
            {
                return;
            }
            // This runs on every request with a valid id, postbacks included, before the company
            // name is loaded.
            ShowJoin();
        }

        if (!this.IsPostBack)
        {
            wan_Company myCompany = new wan_Company();
            SqlDataReader myReader = myCompany.GetCompanyName();
            if (myReader.Read())
            {
                this.labCompany.Text = myReader["CompanyName"].ToString();
            }
            myReader.Close();
        }
    }

    private void ShowJoin()
    {
        wan_Join mySelect = new wan_Join();
        System.Data.SqlClient.SqlDataReader mySelectReader = mySelect.GetJoinByID(nJoinID);
        if (mySelectReader.Read())
        {
            JoinTitle.Text = mySelectReader["JoinTitle"].ToString();
            JoinBody.Text = mySelectReader["JoinBody"].ToString();
            labTime.Text = mySelectReader["JoinTime"].ToString();
        }
        mySelectReader.Close();
    }

    #region 属性
    /// <summary>
    /// This stays -1 when id is absent, and ShowJoin is then never called.
    /// </summary>
    private int nJoinID = -1;
    #endregion
}
