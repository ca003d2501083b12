/*
 * Lists the bank remittance details for topping up by binding the reader from wan_Join.GetMoney to
 * the grvMoney grid on the first load.
 */
using System;
using System.Web;
using System.Web.SessionState;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;
///
/// 充值汇款说明页面
///
public partial class PayMoney : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        if (!this.IsPostBack)
        {
            ShowBank();
        }
    }


    private void ShowBank()
    {
        wan_Join myPayMoney = new wan_Join();
        SqlDataReader myPayMoneyReader = myPayMoney.GetMoney();
        // The grid binds to the open reader, and the reader is closed only after DataBind has read
        // every row.
        this.grvMoney.DataSource = myPayMoneyReader;
        this.grvMoney.DataBind();
        myPayMoneyReader.Close();
    }
}
