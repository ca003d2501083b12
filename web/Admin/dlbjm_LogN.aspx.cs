/*
 * Edits the text of the wan_Agree row chosen by the "id" query string. On the first request it
 * binds Repeater1 to the row with AgreeID 2. It then loads the chosen row's Intro and AgreeBody
 * into title and zhengwen, and enables queding only when that row was found; with no id the button
 * is disabled. queding_Click writes the edited fields, the current admin's name and the server
 * time back to the same row.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

public partial class Admin_dlbjm_LogN : System.Web.UI.Page
{
    /// <summary>
    /// This holds first the query-string value and then the SQL text, in turn.
    /// </summary>
    string str = "";
    AdminSite Admin_SQL = new AdminSite();  //自定义数据处理

    #region 页面加载
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite User = new UserSite();
        if (User.admin_NoTop(false))
        {
            return;
        }
        if (!Page.IsPostBack)
        {
            str = "select AgreeID,AgreeBody,Intro,Name,AgreeTime from wan_Agree where AgreeID=2";
            Admin_SQL.Repeater_Bind(str, Repeater1, true);           
            if (Request.QueryString["id"] != null)
            {
                str = Request.QueryString["id"].ToString();
                // After filtering, the value must still parse as an integer, or int.Parse throws.
                str = Admin_SQL.FiltChar(str);
                if (str != "")
                {
                    str = "select Intro,AgreeBody from wan_Agree where AgreeID=" + int.Parse(str).ToString();
                    SqlDataReader sdr = Admin_SQL.Data_Reader(str);
                    if (sdr.HasRows)
                    {
                        sdr.Read();
                        title.Text = sdr[0].ToString();
                        zhengwen.Text = sdr[1].ToString();                        
                        sdr.Close();
                        Admin_SQL.Data_Close();
                        queding.Enabled = true;
                    }
                }
            }
            else
            {
                queding.Enabled = false;
            }
        }         
    }
    #endregion
    #region 数据操作
    protected void queding_Click(object sender, EventArgs e)
    {
        string intro = Admin_SQL.FiltChar(title.Text);
        // Doubling single quotes keeps the body inside its quoted SQL literal.
        string agreeBody = zhengwen.Text.ToString().Replace("'", "''");
        string name = Admin_SQL.GetName(Session["UserID"].ToString());      
        // The id is read from the query string again, so the postback must keep the same URL.
        str = "update wan_Agree set Intro='" + intro + "',AgreeBody='" + agreeBody + "',Name='" + name + "',AgreeTime=getdate() where AgreeID=" + int.Parse(Request.QueryString["id"].ToString()).ToString();
        Admin_SQL.SQL_Execute(str);
        Literal1.Text = Admin_SQL.ErrStr("系统提示信息", "修改加盟注册条款成功！", "Errr", true);
    }
    #endregion
}
