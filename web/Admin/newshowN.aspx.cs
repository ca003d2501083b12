/*
 * Shows one practice user's details, chosen by UserID in the query string, with a nested list of
 * that user's games. Page_Load joins wan_Users, wan_Practice, wan_Address and wan_Bank for the
 * user and binds Repeater1 through Repeater_Bind. Repeater1_ItemDataBound then uses the page's own
 * connection to run a parameterised query on the item's PracticeID and binds the result to the
 * DataList named GameName.
 */
#pragma warning disable 1591

using System;
using System.Configuration;
using System.Data.Common;
using System.Data.SqlClient;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;

/// <summary>
/// 代练者详细信息查看页。
/// </summary>
public class Admin_newshowN : Page, IRequiresSessionState {

    protected Repeater Repeater1;
    protected HtmlForm form1;

    private AdminSite Admin_SQL = new AdminSite();
    /// <summary>
    /// One connection per page instance, opened and closed around each item's query so the items
    /// use it in turn.
    /// </summary>
    private SqlConnection conn = new SqlConnection(ConfigurationManager.ConnectionStrings["SQLCONNECTIONSTRING"].ConnectionString);

    protected void Page_Load(object sender, EventArgs e) {
        UserSite userSite = new UserSite();
        if (userSite.admin_NoTop(false)) {
            return;
        }
        if (!this.Page.IsPostBack) {
            int userId;
            // TryParse leaves userId at 0 when the value is missing or non-numeric, so the query
            // then runs for UserID=0.
            int.TryParse(Request.QueryString["UserID"], out userId);
            string sql = "select UserName,PracticeID,PracticeName,AddressName,PracticeRealName,PracticeQQ,PracticePhone,PracticeMobile,PracticeEmail,BankName,PracticeBCardID,wan_Practice.CreateTime,wan_Users.State as State,wan_Users.UserID as UserID from wan_Users,wan_Practice,wan_Address,wan_Bank where wan_Users.UserID=wan_Practice.UserID and wan_Address.AddressID=wan_Practice.AddressID and wan_Practice.BankID=wan_Bank.BankID and wan_Users.UserID=" + userId;
            Admin_SQL.Repeater_Bind(sql, Repeater1, true);
        }
    }

    protected void Repeater1_ItemDataBound(object sender, RepeaterItemEventArgs e) {
        if (e.Item.ItemType == ListItemType.Item || e.Item.ItemType == ListItemType.AlternatingItem) {
            // This cast depends on Repeater_Bind having bound the repeater to a data reader.
            DbDataRecord record = (DbDataRecord)e.Item.DataItem;
            DataList gameList = (DataList)e.Item.FindControl("GameName");
            conn.Open();
            SqlCommand command = new SqlCommand();
            command.Connection = conn;
            command.CommandText = "select GameName from wan_PGame where PracticeID=@PracticeID";
            command.Parameters.AddWithValue("@PracticeID", record["PracticeID"]);
            SqlDataReader reader = command.ExecuteReader();
            gameList.DataSource = reader;
            gameList.DataBind();
            // The reader is closed before the connection so the next item can open the connection
            // again.
            reader.Close();
            conn.Close();
        }
    }
}
