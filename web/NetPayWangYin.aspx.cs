/*
 * Starts a top-up through the ChinaBank online gateway. On click it loads the merchant number and
 * MD5 key from the default matching row of wan_OnlinePay. It signs the order number, amount,
 * currency, return URL and merchant number. It then replaces the page with a hidden form that
 * submits itself to the gateway, which later posts the result to Receive.aspx.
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
/// 网银充值
///
public partial class NetPayWangYin : System.Web.UI.Page
{
    /// <summary>
    /// The connection is opened and closed inside Button1_Click only.
    /// </summary>
    SqlConnection conn = new SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings["SQLCONNECTIONSTRING"].ConnectionString);

    protected void Page_Load(object sender, EventArgs e)
    {

    }

    protected void Button1_Click(object sender, EventArgs e)
    {
        //商户编号和MD5密钥
        string v_mid = "";
        string key = "";
        // Without a try/finally, an exception from the query leaves this connection open until the
        // page object is discarded.
        conn.Open();
        string sql = "select * from wan_OnlinePay where IsDefault=1 AND OnlinePayID=1";
        SqlCommand call = new SqlCommand(sql, conn);
        SqlDataReader msr = call.ExecuteReader();
        if (msr.Read())
        {
            // Here OnlineIntro holds the merchant number and OnlineKey the signing key; both stay
            // empty when no row matches.
            v_mid = msr["OnlineIntro"].ToString();
            key = msr["OnlineKey"].ToString();
        }
        msr.Close();
        // The connection is closed right away because nothing after this point touches the
        // database.
        conn.Close();

        //订单编号
        string v_oid = PayID.Text;
        //支付金额
        string v_amount = T_price.Text;
        //币种
        string v_moneytype = "CNY";
        //支付结果返回页面
        string v_url = Request.Url.GetLeftPart(UriPartial.Authority) + ResolveUrl("~/Receive.aspx");
        //数字指纹：v_amount+v_moneytype+v_oid+v_mid+v_url+密钥 的MD5
        string v_md5info = FormsAuthentication.HashPasswordForStoringInConfigFile(v_amount + v_moneytype + v_oid + v_mid + v_url + key, "MD5");

        //以表单提交到网银在线支付网关
        string[,] fields = { { "v_mid", v_mid }, { "v_oid", v_oid }, { "v_amount", v_amount }, { "v_moneytype", v_moneytype },
            { "v_ordername", PayName.Text }, { "v_url", v_url }, { "v_md5info", v_md5info } };
        // The fingerprint above joins its parts with no separators; for example, amount 100.00,
        // CNY and order 123 give a string starting 100.00CNY123, and the MD5 comes back as
        // uppercase hex. The response is cleared so that only the auto-submitting form is sent.
        Response.Clear();
        // The onload handler submits the first form on the page, which is the only one, so the
        // browser posts to the gateway without a click.
        Response.Write("<html><body onload=\"document.forms[0].submit()\"><form method=\"post\" action=\"https://pay3.chinabank.com.cn/PayGate\">");
        // Each row of fields becomes a hidden input; the values are attribute-encoded, while the
        // names are fixed literals.
        for (int i = 0; i < fields.GetLength(0); i++)
            Response.Write("<input type=\"hidden\" name=\"" + fields[i, 0] + "\" value=\"" + HttpUtility.HtmlAttributeEncode(fields[i, 1]) + "\" />");
        Response.Write("</form></body></html>");
        // Response.End stops the request here, so the page's own markup is never rendered after
        // the form.
        Response.End();
    }
}
