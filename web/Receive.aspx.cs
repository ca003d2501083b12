/*
 * Handles the result that the online bank gateway sends back. It loads the MD5 key from the
 * default matching row of wan_OnlinePay, reads the returned fields into the protected fields for
 * the markup, and checks v_md5info against the MD5 of the order number, status, amount, currency
 * and key. status_msg records whether that check passed. When it passed and the status is 20, it
 * inserts a paid wan_Online row.
 */
using System;
using System.Data.SqlClient;
using System.Configuration;
using System.Web;
using System.Web.SessionState;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Security.Cryptography;
using cn.com.chinabank.CBSecurity;
///
/// 充值返回页面
///
public partial class Receive : System.Web.UI.Page
{
    //获取返回的参数
    protected string v_oid;            // 订单的ID信息
    protected string v_pstatus;      // 20 成功支付; 30 支付失败;
    protected string v_pstring;       // 支付的结果; 打款成功
    protected string v_pmode;       // 支付类型; 
    protected string v_ordername;           // 订单人的姓名; 
    protected string v_md5info;		// 数字指纹
    protected string v_amount;      // 返回给网站订单的付款金额。此信息为人民币金额。
    protected string v_moneytype;  // 返回给网站订单的币种。
    protected string remark1;       // 回传信息内容
    protected string remark2;       // 回传信息内容
    /// <summary>
    /// This is set to "ok" or "error" from the fingerprint check alone, whatever the payment
    /// status.
    /// </summary>
    protected string status_msg; 	// 交易状态信息

    /// <summary>
    /// The connection stays open across the key lookup and the optional insert, and is closed at
    /// the end of Page_Load.
    /// </summary>
    SqlConnection conn = new SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings["SQLCONNECTIONSTRING"].ConnectionString);
    protected void Page_Load(object sender, EventArgs e)
    {
        //获取网银加密密钥
        string key = "";
        conn.Open();
        string sql = "select * from wan_OnlinePay where IsDefault=1 AND OnlinePayID=1";
        SqlCommand call = new SqlCommand(sql, conn);
        SqlDataReader msr = call.ExecuteReader();
        if (msr.Read())
        {
            key = msr["OnlineKey"].ToString();
        }
        msr.Close();

        //MD5加密时订单信息
        string key_value = key;
        // Request[...] searches the query string, form, cookies and server variables; a missing
        // key yields null.
        v_oid = Request["v_oid"];
        v_pstatus = Request["v_pstatus"];
        v_pstring = Request["v_pstring"];
        v_pmode = Request["v_pmode"];
        v_ordername = Request["v_ordername"];
        //获得数字指纹
        v_md5info = Request["v_md5info"];
        v_amount = Request["v_amount"];
        v_moneytype = Request["v_moneytype"];
        remark1 = Request["remark1"];
        remark2 = Request["remark2"];

        string mi;
        bool jg;
        string orderstr;
        SqlCommand callinsert;
        // The parts are joined with no separators; for example, order 123, status 20, amount
        // 100.00 and CNY give 1232010 0.00CNY followed by the key, written together as
        // 12320100.00CNY plus the key.
        mi = v_oid + v_pstatus + v_amount + v_moneytype + key_value;

        jg = MD5Util.verifyMD5(mi, v_md5info);
        if (jg)
        {
            status_msg = "ok";
            if (v_pstatus.Equals("20"))
            {
                // A paid result is recorded only when the amount, order number and order name are
                // all non-empty.
                if (v_amount.ToString() != "" && v_oid.ToString() != "" && v_ordername.ToString() != "")
                {
                    // OnlineState 1 marks the row as paid; the order number becomes BusinessID
                    // through int.Parse.
                    orderstr = "INSERT INTO wan_Online (BusinessID,PayName,Money,OnlineState,OnlinePayID) VALUES (@BusinessID,@PayName,@Money,1,1)";
                    callinsert = new SqlCommand(orderstr, conn);
                    callinsert.Parameters.AddWithValue("@BusinessID", int.Parse(v_oid.ToString()));
                    callinsert.Parameters.AddWithValue("@PayName", v_ordername.ToString());
                    callinsert.Parameters.AddWithValue("@Money", v_amount.ToString());
                    callinsert.ExecuteNonQuery();
                }
            }

        }
        else
        {
            status_msg = "error";
        }
        // The connection is closed only when Page_Load completes without an exception.
        conn.Close();
    }
}
