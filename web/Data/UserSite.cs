/*
 * Tracks the public sign-in through a UserName cookie holding a signed forms-authentication
 * ticket, and the admin sign-in through the UserID and RoleID session entries. LoginCookie writes
 * the ticket and LoginName reads it back. OutTime, GetUser and OutLogin work from that cookie.
 * Every redirect is inline script written into the response, so it takes effect in the browser,
 * not on the server.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public class UserSite
{
    public UserSite()
    {

    }

    #region OutTime
    /// <summary>
    /// 没有登录时跳去的提示
    /// </summary>
    public void OutTime()
    {
        // Cookie
        if (LoginName() == null)
        {
            // Both scripts go out before Response.End so the browser still receives them. The
            // second one moves the parent window, so a page shown inside a frame sends the whole
            // frameset back to the start page.
            HttpContext.Current.Response.Write("<script language='javascript'>alert('用户登录超时，请重新登录！请勿非法登录！')</script>");

            HttpContext.Current.Response.Write("<script language='javascript'>window.parent.location.href='../Default.aspx'</script>");
            // The request ends here, so the rest of the calling page never runs for a visitor
            // without a valid ticket.
            HttpContext.Current.Response.End();
        }

    }

    #endregion

    #region 退出登录时设置cookie时间
    /// <summary>
    /// 退出登录出现的提示
    /// </summary>
    public void OutLogin()
    {
        HttpCookie cookieUserID = HttpContext.Current.Request.Cookies.Get("UserName");
        if (cookieUserID != null)
        {
            // Setting Expires ten days back and sending the cookie again makes the browser drop
            // it. When the request carries no UserName cookie, nothing at all is written, not even
            // the farewell message.
            cookieUserID.Expires = DateTime.Now.AddDays(-10);
            HttpContext.Current.Response.Cookies.Add(cookieUserID);
            HttpContext.Current.Response.Cookies.Add(cookieUserID);

            HttpContext.Current.Response.Write("<script language='javascript'>alert('成功退出本系统！')</script>");

            HttpContext.Current.Response.Write("<script language='javascript'>window.parent.location.href='../Default.aspx'</script>");
        }
    }

    #endregion

    #region 获得当前用户
    /// <summary>
    /// 获得当前用户
    /// </summary>
    public string GetUser()
    {
        string loginName = LoginName();
        string userName = "您还没有登录";
        if (loginName != null)
        {
            // The signed name is trimmed. Without one, the fixed not-signed-in text is returned
            // instead of null, so callers can display the result directly.
            userName = loginName.Trim();
        }
        return userName;
    }
    #endregion

    #region 登录cookie
    /// <summary>
    /// 登录时写入的UserName cookie：用户名放在签名加密的票据里，客户端无法伪造
    /// </summary>
    public static HttpCookie LoginCookie(string userName)
    {
        // The ticket is non-persistent with a 30-minute timeout. Encrypt signs and encrypts it, so
        // the cookie value is opaque to the client.
        return new HttpCookie("UserName", FormsAuthentication.Encrypt(new FormsAuthenticationTicket(userName, false, 30)));
    }

    /// <summary>
    /// UserName cookie里签名有效的用户名；没有cookie或签名不对时为null。票据只用来签名，
    /// cookie仍和从前一样在浏览器关闭时失效
    /// </summary>
    public static string LoginName()
    {
        HttpCookie cookie = HttpContext.Current.Request.Cookies.Get("UserName");
        if (cookie == null)
        {
            return null;
        }
        try
        {
            // Decrypt throws on an empty, tampered or unreadable value. The catch turns each such
            // failure into null, the same result as having no cookie.
            FormsAuthenticationTicket ticket = FormsAuthentication.Decrypt(cookie.Value);
            return ticket == null ? null : ticket.Name;
        }
        catch (Exception)
        {
            return null;
        }
    }
    #endregion

    #region FF_String
    public string FF_String()
    {
        return "<,>,'";
    }
    #endregion

    #region admin_NoTop  及判断用户是否有登陆管理权限
    /// <summary>
    /// admin_NoTop  及判断用户是否有登陆管理权限
    /// </summary>
    public bool admin_NoTop(bool index)
    {
        // Unless index is true, this writes a script that sends the whole window to
        // Admin_Default.aspx when the page is loaded on its own rather than inside a frame.
        if (!index)
        {
            HttpContext.Current.Response.Write("<SCRIPT LANGUAGE='JAVASCRIPT'>");
            HttpContext.Current.Response.Write("if (top.location == self.location) {");
            HttpContext.Current.Response.Write("top.location='Admin_Default.aspx';}");
            HttpContext.Current.Response.Write("</SCRIPT>");
        }
        //检测是否用户已经登录了，如果没有登录返回登录页。
        object adminName = HttpContext.Current.Session["UserID"];
        object adminRole = HttpContext.Current.Session["RoleID"];
        // Either session entry being absent or holding an empty string counts as not signed in as
        // admin.
        if (adminName == null || adminRole == null || adminName.ToString() == "" || adminRole.ToString() == "")
        {
            HttpContext.Current.Response.Write("<SCRIPT LANGUAGE='JAVASCRIPT'>");
            HttpContext.Current.Response.Write("top.location='Login.aspx';");
            HttpContext.Current.Response.Write("</SCRIPT>");
            // Returns true after writing the Login.aspx redirect, but the response is not ended.
            // The caller must check the result and stop rendering itself.
            return true;
        }
        else
            return false;
    }
    #endregion
}
