/*
 * Registration form for a new practice account. First load fills the bank, address and game
 * choices and the company name. btnSave_Click checks the password length and the confirmation,
 * then, once the validators pass, runs these steps in order: it creates the user row, reads its
 * UserID back by name, adds the practice profile, reads its PracticeID back by practice name, and
 * adds one game row per checked game. Each later step depends on an ID read back by the step
 * before it, so every insert must complete before its lookup runs.
 */
using System;
using System.Collections;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Register : System.Web.UI.Page
{
    protected TextBox txtUserName;
    protected CustomValidator CvUserName;
    protected RegularExpressionValidator revtxtUser;
    protected TextBox txtPassword;
    protected TextBox txtSecond;
    protected TextBox txtPracticeName;
    protected DropDownList ddlAddressName;
    protected CheckBoxList cblGame;
    protected TextBox txtPracticeSimple;
    protected CuteEditor.Editor txtPracticeIntro;
    protected TextBox txtPracticeRealName;
    protected TextBox txtPracticeCardID;
    protected RegularExpressionValidator RevPracticeCardID;
    protected TextBox txtPracticeQQ;
    protected RegularExpressionValidator RevQQ;
    protected TextBox txtPracticePhone;
    protected RegularExpressionValidator RevPracticePhone;
    protected TextBox txtPracticeMobile;
    protected RegularExpressionValidator RevPracticeMobile;
    protected TextBox txtPracticeEmail;
    protected RegularExpressionValidator RegularExpressionValidator1;
    protected DropDownList ddlBankName;
    protected TextBox txtPracticeBCardID;
    protected RegularExpressionValidator RegularExpressionValidator2;
    protected TextBox txtBUserName;
    protected Label labCompany;
    protected Button btnSave;

    /// <summary>
    /// nBankID and nAddress hold the 1-based positions set by the change handlers; btnSave_Click
    /// uses each list's SelectedValue instead.
    /// </summary>
    private int nBankID = 1;
    private int nAddress = 1;
    /// <summary>
    /// Both start at -1 and are filled from the read-back rows during btnSave_Click.
    /// </summary>
    private int nUserID = -1;
    private int nPracticeID = -1;
    /// <summary>
    /// Parallel lists of the checked games' values and texts, with the same index for the same
    /// game. They start empty on every request, because page fields do not survive postbacks.
    /// </summary>
    System.Collections.ArrayList GameList = new System.Collections.ArrayList();
    System.Collections.ArrayList GameID = new System.Collections.ArrayList();

    protected void Page_Load(object sender, EventArgs e)
    {
        if (!Page.IsPostBack)
        {
            BindBank();
            BindAddress();
            BindCompanyName();
            BindCBl();
        }
    }
    private void BindBank()
    {
        wan_Join join = new wan_Join();
        System.Data.SqlClient.SqlDataReader dr = join.GetBank();
        ddlBankName.DataValueField = "BankID";
        ddlBankName.DataTextField = "BankName";
        ddlBankName.DataSource = dr;
        ddlBankName.DataBind();
        dr.Close();
    }
    private void BindAddress()
    {
        wan_Join join = new wan_Join();
        System.Data.SqlClient.SqlDataReader dr = join.GetAddress();
        ddlAddressName.DataValueField = "AddressID";
        ddlAddressName.DataTextField = "AddressName";
        ddlAddressName.DataSource = dr;
        ddlAddressName.DataBind();
        dr.Close();
    }
    protected void CvUserName_ServerValidate(object source, ServerValidateEventArgs args)
    {
        string userName = args.Value;
        // A true result from Users.CheckUserName marks the name invalid, which makes Page.IsValid
        // false and stops btnSave_Click before any insert.
        if (Users.CheckUserName(userName))
        {
            args.IsValid = false;
            return;
        }
        args.IsValid = true;
    }
    private void BindCompanyName()
    {
        wan_Company company = new wan_Company();
        System.Data.SqlClient.SqlDataReader dr = company.GetCompanyName();
        if (dr.Read())
        {
            labCompany.Text = dr["CompanyName"].ToString();
        }
        dr.Close();
    }

    protected void btnSave_Click(object sender, EventArgs e)
    {
        // Accepts 6 to 20 characters. The default Redirect ends the request, so nothing below runs
        // after a failed check.
        if (txtPassword.Text.Length > 20 || txtPassword.Text.Length < 6)
        {
            Response.Redirect("~/Error/Msg.aspx?ErrorUrl=9");
        }
        if (txtSecond.Text != txtPassword.Text)
        {
            Response.Redirect("~/Error/Msg.aspx?ErrorUrl=10");
        }
        if (txtUserName.Text != "" && txtPassword.Text != "" && cblGame.SelectedIndex != -1 && txtPracticeName.Text != "" && txtPracticeSimple.Text != "" && txtPracticeRealName.Text != "" && txtPracticeCardID.Text != "" && txtPracticeQQ.Text != "" && txtPracticeEmail.Text != "" && txtPracticeBCardID.Text != "")
        {
            Users user = new Users();
            if (Page.IsValid)
            {
                // The password is stored in the form returned by Users.Encrypt.
                user.AddUser(txtUserName.Text, user.Encrypt(txtPassword.Text));
                System.Data.SqlClient.SqlDataReader drID = user.GetUserID(txtUserName.Text);
                if (drID.Read())
                {
                    nUserID = int.Parse(drID["UserID"].ToString());
                }
                else
                {
                    // If the new user cannot be found by name, the reader is closed and
                    // DeleteUsers runs with nUserID still at -1 before returning.
                    drID.Close();
                    user.DeleteUsers(nUserID);
                    return;
                }
                drID.Close();
                try
                {
                    user.AddUsers(nUserID, txtPracticeName.Text, int.Parse(ddlAddressName.SelectedValue), txtPracticeSimple.Text, txtPracticeIntro.Text, txtPracticeRealName.Text, txtPracticeCardID.Text, txtPracticeQQ.Text, txtPracticePhone.Text, txtPracticeMobile.Text, txtPracticeEmail.Text, int.Parse(ddlBankName.SelectedValue), txtPracticeBCardID.Text);
                    // The practice is looked up again by txtPracticeName, so this lookup depends
                    // on that name matching the row just added.
                    System.Data.SqlClient.SqlDataReader draddID = user.GetPracticeID(txtPracticeName.Text);
                    if (draddID.Read())
                    {
                        nPracticeID = int.Parse(draddID["PracticeID"].ToString());
                        try
                        {
                            // Calls the checkbox handler directly to fill GameID and GameList from
                            // the posted selections. Example: checking the first and third games,
                            // with values "3" and "7", gives GameID ["3","7"] and two AddPGame
                            // calls.
                            cblGame_SelectedIndexChanged(cblGame, e);
                            for (int i = 0; i < GameID.Count; i++)
                            {
                                user.AddPGame(int.Parse(GameID[i].ToString()), GameList[i].ToString(), nPracticeID);
                            }
                            txtUserName.Text = "";
                            txtPassword.Text = "";
                            txtPracticeName.Text = "";
                            // Passing false avoids the thread abort that the inner catch would
                            // otherwise catch and turn into code 5.
                            Response.Redirect("~/Error/Msg.aspx?ErrorUrl=4", false);
                        }
                        catch (Exception)
                        {
                            Response.Redirect("~/Error/Msg.aspx?ErrorUrl=5", false);
                        }
                    }
                    // If no practice row is found, no games are added and no redirect happens.
                    draddID.Close();
                }
                catch (Exception ex)
                {
                    // Rethrows with the same message and the original exception as the inner one,
                    // so failures in AddUsers or the lookup surface as an error instead of a
                    // message page.
                    throw new Exception(ex.Message, ex);
                }
            }
        }
    }
    private void BindCBl()
    {
        wan_Game game = new wan_Game();
        System.Data.SqlClient.SqlDataReader dr = game.GetGame();
        cblGame.DataTextField = "GameName";
        cblGame.DataValueField = "GameID";
        cblGame.DataSource = dr;
        cblGame.DataBind();
        dr.Close();
    }
    protected void ddlAddressName_SelectedIndexChanged(object sender, EventArgs e)
    {
        nAddress = ddlAddressName.SelectedIndex + 1;
    }
    protected void ddlBankName_SelectedIndexChanged(object sender, EventArgs e)
    {
        nBankID = ddlBankName.SelectedIndex + 1;
    }
    protected void cblGame_SelectedIndexChanged(object sender, EventArgs e)
    {
        // Clearing first keeps repeated calls from adding duplicates.
        GameID.Clear(); GameList.Clear();
        for (int i = 0; i < cblGame.Items.Count; i++)
        {
            // Only checked items are kept, in list order.
            if (cblGame.Items[i].Selected)
            {
                GameID.Add(cblGame.Items[i].Value);
                GameList.Add(cblGame.Items[i].Text);
            }
        }
    }
}
