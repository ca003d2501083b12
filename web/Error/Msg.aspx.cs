/*
 * Shows a status message chosen by an integer code in the ErrorUrl query string. The code picks
 * the text for the labMsg label and, for codes 1 to 10, a link in litMsg that either goes back in
 * browser history or returns to the referring page. The codes cover successes as well as failures,
 * such as a successful post at 4.
 */
using System;
using System.Data.SqlClient;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Error_Msg : System.Web.UI.Page
{
    /// <summary>
    /// Starts at -1, but TryParse always overwrites it, setting 0 when parsing fails.
    /// </summary>
    int nErrorUrl = -1;

    protected void Page_Load(object sender, EventArgs e)
    {
        // With no ErrorUrl parameter, the page renders with whatever the controls hold in their
        // markup.
        if (Request.QueryString["ErrorUrl"] != null)
        {

            // A non-numeric value such as "abc" returns here, so the page shows no message, not
            // even the default one.
            if (!int.TryParse(Request.QueryString["ErrorUrl"].ToString(), out nErrorUrl))
            {

                return;

            }
            else
            {
                switch (nErrorUrl)
                {
                    // Codes 1, 3 and 6 to 10 report missing or invalid form input and link back
                    // one history step.
                    case 1:
                        labMsg.Text = "用户名，密码及验证码不能为空";
                        litMsg.Text = "<a href='javascript:history.go(-1)'>返回上一页...</a>";
                        break;
                    // Codes 2, 4 and 5 instead navigate to document.referrer, the page that linked
                    // here.
                    case 2:
                        labMsg.Text = "用户名，密码或验证码输入错误";
                        litMsg.Text = "<a href='javascript:window.location.href=document.referrer';>继续操作</a>";
                        break;
                    case 3:
                        labMsg.Text = "游戏类型，QQ号，电话，要求不能为空";
                        litMsg.Text = "<a href='javascript:history.go(-1)'>返回上一页...</a>";
                        break;
                    case 4:
                        labMsg.Text = "信息发布成功";
                        litMsg.Text = "<a href='javascript:window.location.href=document.referrer';>继续操作</a>";
                        break;
                    case 5:
                        labMsg.Text = "信息发布失败";
                        litMsg.Text = "<a href='javascript:window.location.href=document.referrer';>继续操作</a>";
                        break;
                    case 6:
                        labMsg.Text = "没有输入查询类型或输入查询条件";
                        litMsg.Text = "<a href='javascript:history.go(-1)'>返回上一页...</a>";
                        break;
                    case 7:
                        labMsg.Text = "留言姓名，留言主题和留言内容不能为空";
                        litMsg.Text = "<a href='javascript:history.go(-1)'>返回上一页...</a>";
                        break;
                    case 8:
                        labMsg.Text = "QQ号码不能为空";
                        litMsg.Text = "<a href='javascript:history.go(-1)'>返回上一页...</a>";
                        break;
                    case 9:
                        labMsg.Text = "密码长度在6到20位之间";
                        litMsg.Text = "<a href='javascript:history.go(-1)'>返回上一页...</a>";
                        break;
                    case 10:
                        labMsg.Text = "两次密码输入不一致";
                        litMsg.Text = "<a href='javascript:history.go(-1)'>返回上一页...</a>";
                        break;
                    // Any other number, such as 0 or 11, shows a generic unexpected-error text and
                    // leaves litMsg as the markup set it.
                    default:
                        labMsg.Text = "系统发生了意外错误，请与技术员联系";
                        break;

                }
            }



        }
    }
}
