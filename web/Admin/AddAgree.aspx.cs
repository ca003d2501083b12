/*
 * Admin editor for the user agreement: the first GET fills txtAgreeBody from the first row
 * wan_Agree.GetAgree returns, and btnSave passes the edited text to wan_Agree.UpdateAgree.
 */
#pragma warning disable 1591

using System;
using System.Data.SqlClient;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;

/// <summary>
/// 用户协议编辑页。
/// </summary>
public class Admin_AddAgree : Page, IRequiresSessionState {

    protected TextBox txtAgreeBody;
    protected Button btnSave;
    protected HtmlForm form1;

    protected void Page_Load(object sender, EventArgs e) {
        // Loading only on the first request means a postback keeps the admin's edits instead of
        // reloading the stored text.
        if (!this.Page.IsPostBack) {
            wan_Agree agree = new wan_Agree();
            SqlDataReader reader = agree.GetAgree();
            if (reader.Read()) {
                txtAgreeBody.Text = reader["AgreeBody"].ToString();
            }
            reader.Close();
        }
    }

    protected void btnSave_Click(object sender, EventArgs e) {
        wan_Agree agree = new wan_Agree();
        agree.UpdateAgree(txtAgreeBody.Text);
    }
}
