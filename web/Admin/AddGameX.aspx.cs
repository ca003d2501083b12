/*
 * Admin page that adds a game and its highest level through wan_Game.AddGame after a permission
 * check in Page_Load; empty fields, success and failure are reported as script alerts written into
 * the response.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_AddGameX : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        //首先检查模块权限
        UserSite UserSite = new UserSite();
        if (UserSite.admin_NoTop(false))
        {
            return;
        }
    }

    protected void btnSave_Click(object sender, EventArgs e)
    {
        if (txtGameName.Text == "")
        {
            Response.Write("<script>alert('代练游戏名称不能为空！');</script>");
            return;
        }
        if (txtGameRank.Text == "")
        {
            Response.Write("<script>alert('代练游戏最高级别不能为空！');</script>");
            return;
        }

        wan_Game objGame = new wan_Game();
        try
        {
            // int.Parse throws on a rank that is not a whole number, such as abc, and the catch
            // turns that into the failure alert; the boxes are cleared only on success.
            objGame.AddGame(txtGameName.Text, int.Parse(txtGameRank.Text));
            txtGameName.Text = "";
            txtGameRank.Text = "";
            Response.Write("<script>alert('代练游戏添加成功！');</script>");
        }
        catch 
        {
            Response.Write("<script>alert('代练游戏添加失败！');</script>");
        }
    }

}
