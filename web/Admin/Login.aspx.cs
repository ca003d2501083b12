/*
 * Handles admin login with a six-character captcha. The first GET builds the captcha from a
 * 62-character list using a cryptographic random source, stores it in Session["Validator"] and
 * points the image at ValidateImage.aspx. On submit, the HTML-encoded name and the encrypted
 * password go to GetAdminLogin. A returned row plus a case-insensitive captcha match puts the
 * user's ID, role and name into the session, records the login with an incremented count, and
 * redirects to Admin_Default.aspx. Any failure makes a new captcha and redirects to the error
 * page.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Security.Cryptography;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Text;

public partial class Admin_Login : System.Web.UI.Page
{
    /// <summary>
    /// One static generator is shared by all requests.
    /// </summary>
    private static readonly RNGCryptoServiceProvider RandomProvider = new RNGCryptoServiceProvider();
    /// <summary>
    /// Filled by InitLetterList for each page object. CreateValidateString removes characters from
    /// it as they are picked.
    /// </summary>
    StringBuilder LetterList = new StringBuilder();
    readonly string sValidatorImageUrl = "ValidateImage.aspx";
    protected void Page_Load(object sender, EventArgs e)
    {
        if (!Page.IsPostBack)
        {
            Session["Validator"] = CreateValidateString(6);
            this.ValidateImage.ImageUrl = sValidatorImageUrl;
        }
    }
    //接收并记录管理员登陆信息
    protected void btnLogin_Click(object sender, ImageClickEventArgs e)
    {
        //判断页面是否为空
        if (admin.Text != "" && UserPassword.Text != "" && Validator.Text != "")
        {
            string admins = Server.HtmlEncode(admin.Text.Trim());
            string passwords = Server.HtmlEncode(UserPassword.Text.Trim());
            string UserID = "";
            string RoleID = "";
            string AdminName = "";
            Users objLogin = new Users();
            // Only the first row of the returned reader is read.
            SqlDataReader dr = objLogin.GetAdminLogin(admins, objLogin.Encrypt(passwords));
            //读取数据
            if (dr.Read())
            {
                UserID = dr["UserID"].ToString();
                RoleID = dr["RoleID"].ToString();
                AdminName = dr["UserName"].ToString();
            }
            //判断用户密码和验证码是否正常
            if (UserID != null && UserID != "" && string.Equals(Validator.Text.Trim(), Session["Validator"] as string, StringComparison.OrdinalIgnoreCase))
            {
                Session["UserID"] = UserID;
                Session["RoleID"] = RoleID;
                Session["UserName"] = AdminName;

                // LoginTimes must be read before the reader is closed. A stored 4 is recorded as
                // 5.
                string count = dr["LoginTimes"].ToString();

                int loginTimes = int.Parse(count) + 1;
                //获取管理员IP地址
                string ipaddress = Page.Request.UserHostAddress;
                //记录登陆信息
                objLogin.AddAdminInfo(int.Parse(UserID), ipaddress, loginTimes);
                // The reader is closed before Response.Redirect, which ends the request.
                dr.Close();
                //管理员登陆页面
                Response.Redirect("Admin_Default.aspx");
            }
            else //登陆失败
            {
                dr.Close();
                // A new captcha replaces the old one, so the value just tried cannot be submitted
                // again.
                Session["Validator"] = CreateValidateString(6);
                this.ValidateImage.ImageUrl = sValidatorImageUrl;
                Response.Redirect("~/Error/Msg.aspx?ErrorUrl=2");
            }
            dr.Close();
        }
        else//为空
        {
            Response.Redirect("~/Error/Msg.aspx?ErrorUrl=1");
        }
    }

    #region 验证字符串类
    /// <summary>
    /// 获得随机数
    /// </summary>
    /// <param name="min">最小值</param>
    /// <param name="max">最大值</param>
    private int GetRandomint(int min, int max)
    {
        // value % (max - min) lies in 0..max-min-1, so the result runs from min to max-1. For
        // example, (0, 61) gives 0..60. When max <= min, min is returned without drawing bytes.
        if (max <= min)
        {
            return min;
        }
        byte[] buffer = new byte[4];
        RandomProvider.GetBytes(buffer);
        uint value = BitConverter.ToUInt32(buffer, 0);
        return min + (int)(value % (uint)(max - min));
    }
    /// <summary>
    /// 创建验证字符串
    /// </summary>
    private string CreateValidateString(int nLen)
    {
        // Each picked character is removed from the list, so the result has distinct characters.
        // The list shrinks by one per pick, starting from 62.
        InitLetterList();
        StringBuilder sd = new StringBuilder(nLen);
        int mm;
        for (int i = 0; i < nLen; i++)
        {
            mm = GetRandomint(0, LetterList.Length - 1);
            sd.Append(LetterList[mm].ToString());
            LetterList.Remove(mm, 1);
        }
        return sd.ToString();
    }
    /// <summary>
    /// 初始化字母表 英文字母加数字
    /// </summary>
    private void InitLetterList()
    {
        // Digits come first, then lowercase, then uppercase: index 0 is '0', 10 is 'a', 36 is 'A',
        // 62 characters in all.
        int i;
        for (i = 0; i < 10; i++)
        {
            LetterList.Append(i.ToString());
        }
        for (i = 0; i < 26; i++)
        {
            LetterList.Append(((char)('a' + i)).ToString());
        }
        for (i = 0; i < 26; i++)
        {
            LetterList.Append(((char)('A' + i)).ToString());
        }
    }
    #endregion

}
