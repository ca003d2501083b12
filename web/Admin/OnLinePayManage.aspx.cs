/*
 * Admin page listing online payment interfaces in a grid. An edit command loads one record into
 * the form, and the save button writes the merchant fields back. An IsDefault command toggles a
 * record's flag between 0 and 1. The selected record ID survives postbacks, so the edit command
 * must come before the save, and -1 means nothing is selected.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

public partial class Admin_OnLinePayManage : System.Web.UI.Page
{
    // 正在编辑的记录ID，随页面的ViewState往返，每个管理员各自一份
    private int nOnlinePayID { get { return ViewState["nOnlinePayID"] == null ? -1 : (int)ViewState["nOnlinePayID"]; } set { ViewState["nOnlinePayID"] = value; } }

    /// <summary>
    /// /PageLoad
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite User = new UserSite();
        if (User.admin_NoTop(false))
        {
            return; //判断是否登陆
        }
        AdminSite Admin = new AdminSite();
        // Admins without right 1008 are sent to Error.aspx; the return keeps the rest of the load
        // from running.
        if (!Admin.AdminRole(1008))
        {
            Response.Redirect("Error.aspx");
            return;
        }
        if (!Page.IsPostBack)
        {
            BindOnlinePay();
        }
    }

    #region 绑定在线支付接口
    /// <summary>
    /// Binds the grid straight from an open data reader, which is closed only after DataBind has
    /// consumed it.
    /// </summary>
    private void BindOnlinePay()
    {
        wan_Join item = new wan_Join();
        SqlDataReader sdr = item.GetOnlinePay();
        grvOnlinePay.DataSource = sdr;
        grvOnlinePay.DataBind();
        sdr.Close();
    }
    #endregion

    #region 在线支付接口修改
    protected void btnEdit_Click(object sender, EventArgs e)
    {
        // Without a prior edit command the ID is -1 and the click does nothing.
        if (nOnlinePayID != -1)
        {
            // Intro and key must be non-empty; the account field may be blank.
            if (txtOnlineIntro.Text == "" || txtOnlineKey.Text == "")
            {
                Response.Write("<script>alert('商户编号和密钥不能为空！');</script>");
                return;
            }
            wan_Join item = new wan_Join();
            item.UpDateOnPay(nOnlinePayID, txtOnlineIntro.Text, txtOnlineAccount.Text, txtOnlineKey.Text);
            // Resetting to -1 after the update means a second click saves nothing until another
            // row is picked.
            nOnlinePayID = -1;
            BindOnlinePay();
            labOnlineName.Text = "";
            txtOnlineIntro.Text = "";
            txtOnlineAccount.Text = "";
            txtOnlineKey.Text = "";
            Response.Write("<script>alert('数据修改成功！');</script>");
        }
    }
    #endregion

    #region 在线支付接口点击
    protected void grvOnlinePay_RowEditing(object sender, GridViewEditEventArgs e)
    {
    }

    protected void grvOnlinePay_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        wan_Join item = new wan_Join();
        if (e.CommandName == "edit")
        {
            SqlDataReader sdr = item.GetOnlinePayByID(int.Parse(e.CommandArgument.ToString()));
            if (sdr.Read())
            {
                // The ID is kept only when the row exists, so a missing record leaves the previous
                // selection in place.
                nOnlinePayID = int.Parse(e.CommandArgument.ToString());
                labOnlineName.Text = sdr["OnlineName"].ToString();
                txtOnlineIntro.Text = sdr["OnlineIntro"].ToString();
                txtOnlineAccount.Text = sdr["OnlineAccount"].ToString();
                txtOnlineKey.Text = sdr["OnlineKey"].ToString();
            }
            sdr.Close();
        }
        //开启或关闭接口
        if (e.CommandName == "IsDefault")
        {
            SqlDataReader sdr = item.GetOnlinePayByID(int.Parse(e.CommandArgument.ToString()));
            if (sdr.Read())
            {
                // A stored 0 becomes 1 and a stored 1 becomes 0; any other value is left as is,
                // but the grid still rebinds.
                if (sdr["IsDefault"].ToString() == "0")
                {
                    item.UpDateOnlineIsDefault(int.Parse(e.CommandArgument.ToString()), 1);
                }
                else if (sdr["IsDefault"].ToString() == "1")
                {
                    item.UpDateOnlineIsDefault(int.Parse(e.CommandArgument.ToString()), 0);
                }
            }
            sdr.Close();
            BindOnlinePay();
        }
    }
    #endregion
}
