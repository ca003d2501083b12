/*
 * Shows one message row picked by the numeric LeaveID in the query string and lets an admin reply
 * to it. Page_Load stops early when UserSite.admin_NoTop(false) returns true, validates LeaveID
 * and binds Repeater1 to a reader over the matching wan_LeaveWord row. Repeater1_ItemDataBound
 * fills each item's two name labels, body and reply box, and for an unreplied row whose ToWho is 1
 * enables the reply button and sets that row's State to 1. Repeater1_ItemCommand saves the reply
 * text. Both handlers take the row id from the query string again, not from the bound record.
 */
using System;
using System.Data.Common;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

public partial class Admin_lyshowN : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        AdminSite cls= new AdminSite();
        UserSite user = new UserSite();
        if (user.admin_NoTop(false))
        { return; }
        if (!Page.IsPostBack)
        {
            // The null and empty checks run first so IsNumeric is never handed null; any failure
            // writes a message and returns before a query string is built.
            if (Request.QueryString["LeaveID"] == null || Request.QueryString["LeaveID"].ToString() == "" || !cls.IsNumeric(Request.QueryString["LeaveID"].ToString()))
            {
                Response.Write("您操作错误！请不要可以破坏！");
                return;
            }
            // The repeater reads the rows during DataBind, so Data_Close is called only after
            // binding has finished.
            string str = "select * from wan_LeaveWord where LeaveID=" + Request.QueryString["LeaveID"].ToString();
            Repeater1.DataSource = cls.Data_Reader(str);
            Repeater1.DataBind();
            cls.Data_Close();
        }
    }
    protected void Repeater1_ItemDataBound(object sender, RepeaterItemEventArgs e)
    {
        // Header, footer and separator items carry no data item, so only data items are filled.
        if (e.Item.ItemType == ListItemType.AlternatingItem || e.Item.ItemType == ListItemType.Item)
        {
            Literal ToUserID = (Literal)e.Item.FindControl("ToWho");
            Literal WhoLog = (Literal)e.Item.FindControl("WhoTo");
            Literal Body = (Literal)e.Item.FindControl("neirong");
            TextBox ReplyCon = (TextBox)e.Item.FindControl("huifu");
            Button queding = (Button)e.Item.FindControl("queding");
            // Because the repeater is bound to a data reader, each item's DataItem is a
            // DbDataRecord.
            DbDataRecord myDataReader = (DbDataRecord)e.Item.DataItem;

            AdminSite cls = new AdminSite();
            AdminSite fl = new AdminSite();
            // ToWho 0 links the sender to their practice page when a wan_Practice row exists for
            // UserID, and otherwise shows GetName. ToWho 1 links to the admin list. Any other
            // value leaves both labels empty, and int.Parse throws on a non-integer.
            if (int.Parse(myDataReader["ToWho"].ToString().Trim()) == 0)
            {
                string fls = "select PracticeID,PracticeName from wan_Practice where UserID=" + myDataReader["UserID"].ToString().Trim();
                SqlDataReader flss = cls.Data_Reader(fls);
                if (flss.Read())
                {
                    // Only the practice name is HTML-encoded; the id is placed in the link as it
                    // was read.
                    ToUserID.Text = "<a href='../DLPage.aspx?ID=" + flss[0].ToString() + "' target='_blank'>" + HttpUtility.HtmlEncode(flss[1].ToString()) + "</a>";
                }
                else
                {
                    ToUserID.Text = fl.GetName(myDataReader["UserID"].ToString().Trim());
                }
                // The practice reader is closed before Data_Close runs on the same AdminSite
                // object.
                flss.Close();
                cls.Data_Close();

                WhoLog.Text = "网站客服";
            }
            else if (int.Parse(myDataReader["ToWho"].ToString().Trim()) == 1)
            {
                ToUserID.Text = "<a href='AdminList.aspx?ID=" + myDataReader["UserID"].ToString().Trim() + "' target='right'>" + fl.GetName(myDataReader["UserID"].ToString().Trim()) + "</a>";
                WhoLog.Text = "代练吧";
            }
          
            // Encoding comes before the replace so that the inserted <BR/> tags stay markup. For
            // example "a\r\nb" becomes "a<BR/>\nb".
            string Btody = HttpUtility.HtmlEncode(myDataReader["LeaveBody"].ToString()).Replace("\r", "<BR/>");
            // Only the literal text "chr(32)" is replaced, not real spaces.
            Btody = Btody.Replace("chr(32)", "&nbsp;&nbsp;");
            
            Body.Text = Btody;
            ReplyCon.Text = myDataReader["ReplyContent"].ToString();

            // The button is enabled only for rows with IsReply 0 and ToWho 1. Such a row is marked
            // State=1 each time it is bound, which happens only on a first, non-postback load.
            if (int.Parse(myDataReader["IsReply"].ToString()) == 0 && int.Parse(myDataReader["ToWho"].ToString()) == 1)
            {
                queding.Enabled = true;
                string strState = "update wan_LeaveWord set State=1 where LeaveID=" + Request.QueryString["LeaveID"].ToString();
                cls.SQL_Execute(strState);
            }
            else
            {
                // Replied rows, and rows with ToWho other than 1, keep their reply box text but
                // cannot be submitted.
                queding.Enabled = false;
                ReplyCon.ToolTip = "您不能修改回复后及代练吧回复的内容！";
            }

        }
    }
    protected void Repeater1_ItemCommand(object source, RepeaterCommandEventArgs e)
    {
        if (e.CommandName == "queding")
        {
            AdminSite cls = new AdminSite();
            string leaveID = Request.QueryString["LeaveID"];
            // The id is checked again because it goes straight into the update statement.
            if (leaveID == null || leaveID == "" || !cls.IsNumeric(leaveID))
            { return; }
            TextBox ReplyCon = (TextBox)e.Item.FindControl("huifu");
            // FiltChar runs on the reply before it is placed inside the quoted SQL literal.
            string Con = cls.FiltChar(ReplyCon.Text);
            // ReplyTime takes the database server's clock through getdate(), not the web server's.
            string str = "update wan_LeaveWord set IsReply=1,ReplyContent='" + Con + "',ReplyTime=getdate()  where LeaveID=" + leaveID;
            cls.SQL_Execute(str);
            Literal1.Text = cls.ErrStr("系统提示信息", "回复成功！", "errre",false);
        }
    }
}
