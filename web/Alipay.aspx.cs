/*
 * Starts a top-up through the Alipay gateway when the button is clicked. It reads the merchant
 * code, account and key from the default matching row of wan_OnlinePay and passes them, with fixed
 * trade, logistics and return settings and the entered amount, to Gateway.AliPay.CreatUrl to get a
 * request URL. If all three text boxes are filled, it records a pending row in wan_Online, then
 * redirects the browser to that URL. The connection field is opened and closed within the one
 * click handler, and the three string fields only carry the database values to the URL builder.
 */
using System;
using System.Configuration;
using System.Web;
using System.Data.SqlClient;
using System.Web.SessionState;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Gateway;

///
/// 支付宝充值
///
public partial class Alipay : System.Web.UI.Page
{
    #region 绑定控件
    /// <summary>
    /// The Text of PayID goes through int.Parse into BusinessID, so a non-numeric value throws
    /// before the insert runs.
    /// </summary>
    protected global::System.Web.UI.WebControls.TextBox PayID;
    protected global::System.Web.UI.WebControls.TextBox PayName;
    protected global::System.Web.UI.WebControls.TextBox T_price;
    protected global::System.Web.UI.WebControls.Button Button1;
    #endregion

    #region 属性
    /// <summary>
    /// Each page instance gets its own connection from the SQLCONNECTIONSTRING entry; only
    /// Button1_Click opens it.
    /// </summary>
    SqlConnection conn = new SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings["SQLCONNECTIONSTRING"].ConnectionString);
    /// <summary>
    /// These stay empty when no wan_OnlinePay row matches, and the URL is then built with empty
    /// merchant values.
    /// </summary>
    string HeID = "";
    string email = "";
    string pass = "";
    #endregion
    protected void Page_Load(object sender, EventArgs e)
    {

    }

    protected void Button1_Click(object sender, EventArgs e)
    {
        // The finally block closes the connection whether the query, the insert or the redirect
        // ends the handler. Response.Redirect(string) ends the request by throwing, and the
        // finally block still runs.
        try
        {
            conn.Open();
            string sql = "select * from wan_OnlinePay where IsDefault=1 AND OnlinePayID=2";
            SqlCommand call = new SqlCommand(sql, conn);
            SqlDataReader msr = call.ExecuteReader();
            // Only the first matching row is used.
            if (msr.Read())
            {
                //email为账户，pass为密钥，HeID为编码
                email = msr["OnlineAccount"].ToString();
                pass = msr["OnlineKey"].ToString();
                HeID = msr["OnlineIntro"].ToString();
            }
            // The reader must be closed before the insert below, because the same connection is
            // used and it holds one open reader at a time.
            msr.Close();

            DateTime dtPayOutTime;
            dtPayOutTime = System.DateTime.Now;
            // The order number is the current local time as a 17-digit string, from the four-digit
            // year down to milliseconds.
            string PayOutTime = dtPayOutTime.ToString("yyyyMMddHHmmssfff");

            //支付网关
            string strUrl = "https://www.alipay.com/cooperate/gateway.do?";
            //交易类型
            string exterface = "trade_create_by_buyer";
            //商户ID
            string strio = HeID;
            //签名类型
            string strType = "MD5";
            //商品描述
            string strPro_name = "订单商品";
            //备注信息(源回传参数)可以不填
            string strnote = "虚拟物品交易";
            //数量
            string strpronums = "1";
            //金额
            string strpricenums = T_price.Text;
            //被指定返回域
            string show_return_url = "www.alipay.com";
            //用户邮箱
            string payee_account = email;
            //用户密钥
            string mypass = pass;
            //支付成功页面
            string returnUrl = Request.Url.GetLeftPart(UriPartial.Authority) + ResolveUrl("~/alipay_return.aspx");
            //通知处理URL
            string noify_url = Request.Url.GetLeftPart(UriPartial.Authority) + ResolveUrl("~/alipay_notify.aspx");
            //物流公司名称
            string strexpress = "EMS";

            //********快递相关
            //EMS收取的价格，如果 logistics_type 为 EMS 必须填写，否
            //则报错；如果 logistics_type 不为 EMS，则此参数无效。
            string strpostfee = "0";
            //价格承担方，如果 postage_payment 为 BUYER_PAY或SELLER_P
            //AY必须填写，否则报错；如果 postage_payment 为 BUYER_PAY
            //_AND_SELLER_PAY或者为 BUYER_PAY_ANDSELLER_PAY，则此
            //参数无效
            string strpardesc = "SELLER_PAY";
            //物流类型EXPRESS（一般物流）
            string strmethod = "EXPRESS";
            //平邮收取的价格，如果 logistics_type 为 POST 必须填写，
            //否则报错；如果 logistics_type 不为 POST，则此参数无效。
            string strslefee = "0";
            //价格承担方，如果 postage_payment 为 BUYER_PAY或
            //SELLER_PAY必须填写，否则报错；如果 postage_payment 为
            //BUYER_PAY_AND_SELLER_PAY 或者为 BUYER_PAY_ANDSELLER_PAY，则
            //此参数无效.
            string strguan = "SELLER_PAY";
            //收货方是否需收取物流费
            string strgu = "1";

            Gateway.AliPay myConnect = new Gateway.AliPay();

            // The URL is built and the redirect happens even when the check below skips the
            // insert.
            string MyStr = myConnect.CreatUrl(strUrl, exterface, strio, strType, PayOutTime, strPro_name, strnote, strpronums, strpricenums, show_return_url, payee_account, mypass, returnUrl, noify_url, strexpress, strpostfee, strpardesc, strmethod, strslefee, strguan, strgu);
            // The pending row is written only when all three boxes are non-empty; OnlineState 0
            // marks it as not yet paid, and Money is stored from the raw price text.
            if (PayID.Text != "" && PayName.Text != "" && T_price.Text != "")
            {
                string insert = "INSERT INTO wan_Online (BusinessID,PayName,Money,OnlineState,OnlinePayID) VALUES (@BusinessID,@PayName,@Money,0,1)";
                SqlCommand insertcall = new SqlCommand(insert, conn);
                insertcall.Parameters.AddWithValue("@BusinessID", int.Parse(PayID.Text));
                insertcall.Parameters.AddWithValue("@PayName", PayName.Text);
                insertcall.Parameters.AddWithValue("@Money", T_price.Text);
                insertcall.ExecuteNonQuery();
            }
            // The redirect comes after the insert, so the pending row exists before the user
            // reaches the gateway.
            Response.Redirect(MyStr);
        }
        finally
        {
            conn.Close();
        }
    }
}
