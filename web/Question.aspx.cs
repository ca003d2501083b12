/*
 * Shows one help article, chosen by the id request value, by loading its title, body and creation
 * time through wan_Help.GetHelpByID into labels.
 */
using System;
using System.Web;
using System.Web.SessionState;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

///
/// 发货解决方案
///

public partial class Question : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        // Request.Params looks in the query string, form, cookies and server variables, so the id
        // can come from any of them.
        if (Request.Params["id"] != null)
        {
            if (!int.TryParse(Request.Params["id"].ToString(), out nHelpID))
            {
                return;
            }

            // The article is loaded only on the first request; postbacks rely on the labels
            // keeping their text.
            if (!this.Page.IsPostBack)
            {
                ShowHelp();
            }
        }
    }

    private void ShowHelp()
    {
        wan_Help help = new wan_Help();
        System.Data.SqlClient.SqlDataReader helpReader = help.GetHelpByID(nHelpID);
        if (helpReader.Read())
        {
            this.labHelpTitle.Text = helpReader["HelpTitle"].ToString();
            this.labHelpBody.Text = helpReader["HelpBody"].ToString();
            this.labDate.Text = helpReader["CreateTime"].ToString();

        }
        helpReader.Close();
    }

    #region 属性
    /// <summary>
    /// This stays -1 unless id parses, and ShowHelp is called only after a successful parse.
    /// </summary>
    private int nHelpID = -1;
    #endregion
}
