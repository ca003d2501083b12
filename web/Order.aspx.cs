/*
 * Order form that submits a new business record. Every request sets Literal1, the head inner HTML
 * and the title from AdminSite. First load also shows the company logo, fills the game list and
 * builds the company contact link. btnUpLoad_Click checks the required fields, composes the task
 * text and start date, and passes everything to wan_Business.AddBusiness. It then redirects with
 * code 4 after the insert, or code 5 if the insert throws. A practice ID and name given in the
 * query string are filled in during Init.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Order : System.Web.UI.Page
{
    protected HtmlHead mycss;
    protected Image img;
    protected Label labQQ;
    protected DropDownList ddlGame;
    protected TextBox txtGameMessage;
    protected TextBox txtBGameID;
    protected TextBox txtDay;
    protected DropDownList ddlLeave;
    protected TextBox txtStart;
    protected TextBox txtEnd;
    protected TextBox txtDelayTime;
    protected datex datex1;
    protected RadioButtonList rbtModeTime;
    protected TextBox txtQQ;
    protected RegularExpressionValidator RevQQ;
    protected TextBox txtMobile;
    protected RegularExpressionValidator RevMobile;
    protected TextBox txtPhone;
    protected RegularExpressionValidator RevPhone;
    protected TextBox txtPracticeName;
    protected TextBox txtPracticeID;
    protected TextBox txtPay;
    protected RadioButtonList rbtCard;
    protected TextBox txtAgreemet;
    protected Button btnUpLoad;
    protected Literal Literal1;
    protected HtmlForm form1;

    private int nGameID = 1;
    protected void Page_Load(object sender, EventArgs e)
    {
        AdminSite site = new AdminSite();
        Literal1.Text = site.WriteWWW();
        mycss.InnerHtml = site.GetCssPass();
        mycss.Title = site.GetTitle();
        if (!Page.IsPostBack)
        {
            wan_Company company = new wan_Company();
            System.Data.SqlClient.SqlDataReader dr = company.GetCompanyLogo();
            if (dr.Read())
            {
                img.ImageUrl = "~" + dr["Url"].ToString();
            }
            dr.Close();
            BindGame();
            showCompanyQQ();
        }
    }
    private void showCompanyQQ()
    {
        wan_Company company = new wan_Company();
        System.Data.SqlClient.SqlDataReader dr = company.GetCompanyQQ();
        if (dr.Read())
        {
            // The CompanyQQ value appears twice: as the uin of the link target and inside the
            // image source.
            labQQ.Text = "<a target='_blank' href='tencent://message/?uin=" + dr["CompanyQQ"].ToString() + "&Site=gamesite.example&Menu=yes'><img border='0' src='http://wpa.qq.com/pa?p=1:" + dr["CompanyQQ"].ToString() + ":6' alt='点击我交流'/></a>";
        }
        dr.Close();
    }

    private void BindGame()
    {
        wan_Game game = new wan_Game();
        System.Data.SqlClient.SqlDataReader dr = game.GetGame();
        ddlGame.DataTextField = "GameName";
        ddlGame.DataValueField = "GameID";
        ddlGame.DataSource = dr;
        ddlGame.DataBind();
        dr.Close();
        // Preselects the second game, so the list needs at least two rows; an index past the end
        // of the list throws.
        ddlGame.SelectedIndex = 1;
    }

    protected void btnUpLoad_Click(object sender, EventArgs e)
    {
        // Redirect with its default ending aborts the request, so an empty QQ never reaches the
        // insert.
        if (txtQQ.Text == "")
        {
            Response.Redirect("~/Error/Msg.aspx?ErrorUrl=8");
        }
        // If any other required field is empty, the click does nothing.
        if (ddlGame.SelectedIndex != -1 && txtGameMessage.Text != "" && txtBGameID.Text != ""
            && txtDay.Text != "" && txtStart.Text != "" && txtEnd.Text != "" && txtQQ.Text != null && txtPracticeID.Text != ""
            && txtPracticeName.Text != ""  && txtPay.Text != "" && txtAgreemet.Text != "")
        {
            try
            {
                // The start date comes from the hidden field "hidd" inside the datex1 control. A
                // value that DateTime.Parse rejects lands in the catch and shows code 5.
                System.Web.UI.WebControls.HiddenField HdTime = (System.Web.UI.WebControls.HiddenField)datex1.FindControl("hidd");
                wan_Business business = new wan_Business();
                // Task text example: days "5", level "X", start "10" and end "20" give
                // "5天X从10到20". Details.aspx reads the leading day count back from before "天等级".
                business.AddBusiness(int.Parse(ddlGame.SelectedValue), txtGameMessage.Text, txtBGameID.Text, txtDay.Text + "天" + ddlLeave.SelectedValue + "从" + txtStart.Text + "到" + txtEnd.Text, txtDelayTime.Text, DateTime.Parse(HdTime.Value), rbtModeTime.SelectedValue, txtQQ.Text, txtMobile.Text, txtPhone.Text, txtPracticeName.Text, txtPracticeID.Text, txtPay.Text, rbtCard.SelectedValue, txtAgreemet.Text);

                txtGameMessage.Text = "";
                txtBGameID.Text = "";
                txtDay.Text = "";
                txtStart.Text = "";
                txtEnd.Text = "";
                txtQQ.Text = "";
                txtPhone.Text = "";
                txtMobile.Text = "";
                txtPracticeName.Text = "";
                txtPay.Text = "";
                txtAgreemet.Text = "";
                rbtCard.SelectedIndex = -1;
                // Passing false keeps the redirect from aborting the thread inside the try, so the
                // catch only sees failures from parsing or the insert.
                Response.Redirect("~/Error/Msg.aspx?ErrorUrl=4", false);
            }
            catch (Exception)
            {
                Response.Redirect("~/Error/Msg.aspx?ErrorUrl=5", false);
            }
        }
    }
    protected void ddlGame_SelectedIndexChanged(object sender, EventArgs e)
    {
        // Stores the 1-based position of the chosen game; the submit handler reads
        // ddlGame.SelectedValue instead.
        nGameID = ddlGame.SelectedIndex + 1;
    }
    protected void txtPracticeID_Init(object sender, EventArgs e)
    {
        // Both query values must be present; the fields are then prefilled and made read-only.
        if (Request.QueryString["ID"] != null && Request.QueryString["Name"] != null)
        {
            txtPracticeID.Text = Request.QueryString["ID"].ToString();
            txtPracticeName.Text = Request.QueryString["Name"].ToString();
            txtPracticeName.ReadOnly = true;
            txtPracticeID.ReadOnly = true;
        }
    }
}
