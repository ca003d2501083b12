/*
 * Shows a message record chosen by the ID query value, with more detail for logged-in visitors.
 * Page_Load parses ID into nMessageID, then, on the first request only, picks a panel by whether
 * UserSite.LoginName returns a name and fills it from wan_Message.GetMessageSearch. Both bind
 * methods read the same row; the logged-in one also fills phone, QQ and separate game and online
 * labels.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

public partial class SearchGame : System.Web.UI.Page
{
    private int nMessageID = -1;

    protected void Page_Load(object sender, EventArgs e)
    {
        if (Request.QueryString["ID"] != null)
        {
            // A missing ID leaves nMessageID at -1 and the lookup still runs with it; a
            // non-integer ID returns before any panel is set.
            if (!int.TryParse(Request.QueryString["ID"].ToString(), out nMessageID))
            {
                return;
            }
        }

        if (this.Page.IsPostBack == false)
        {
            string login = UserSite.LoginName();

            if (login != null)
            {
                PanLogin.Visible = true;
                PanUnlogin.Visible = false;
                BindLogin();
            }
            else
            {
                PanUnlogin.Visible = true;
                PanLogin.Visible = false;
                BindSearchGame();
            }
        }
    }

    private void BindSearchGame()
    {
        wan_Message book_Message = new wan_Message();
        SqlDataReader reader = book_Message.GetMessageSearch(nMessageID);

        if (reader.Read())
        {
            // Each database value is HTML-encoded on its own, while the &nbsp; separators are
            // added after encoding so they render as spaces rather than as literal text.
            labGameName.Text = HttpUtility.HtmlEncode(reader["GameName"].ToString()) + "&nbsp;&nbsp;" + HttpUtility.HtmlEncode(reader["MessageLine"].ToString()) + "&nbsp;&nbsp;" + HttpUtility.HtmlEncode(reader["MessageTime"].ToString());
            labMessageOrder.Text = HttpUtility.HtmlEncode(reader["MessageOrder"].ToString());
        }
        reader.Close();
    }

    private void BindLogin()
    {
        wan_Message book_Message = new wan_Message();
        SqlDataReader reader = book_Message.GetMessageSearch(nMessageID);

        if (reader.Read())
        {
            labTitle.Text = HttpUtility.HtmlEncode(reader["GameName"].ToString()) + "&nbsp;&nbsp;" + HttpUtility.HtmlEncode(reader["MessageLine"].ToString()) + "&nbsp;&nbsp;" + HttpUtility.HtmlEncode(reader["MessageTime"].ToString());
            labGameName1.Text = HttpUtility.HtmlEncode(reader["GameName"].ToString());
            labOnline.Text = HttpUtility.HtmlEncode(reader["MessageLine"].ToString());
            labPhone.Text = HttpUtility.HtmlEncode(reader["MessagePhone"].ToString());
            labQQ.Text = HttpUtility.HtmlEncode(reader["MessageQQ"].ToString());
            labOrder.Text = HttpUtility.HtmlEncode(reader["MessageOrder"].ToString());
        }
        reader.Close();
    }
}
