/*
 * Shows one notice chosen by a number from the request: NoticeID selects a row through wan_Notice,
 * otherwise ID selects one through wan_Company, and either path fills the same title, body, date
 * and source labels. NoticeID is checked first, so when both are sent ID is ignored. A value that
 * is not an integer ends the load with no query, leaving the labels as the markup sets them.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

public partial class Notice : System.Web.UI.Page
{
    private int nNoticeID = -1;
    private int nPracticeNoticeID = -1;

    protected void Page_Load(object sender, EventArgs e)
    {
        if (Request.Params["NoticeID"] != null)
        {
            if (!int.TryParse(Request.Params["NoticeID"].ToString(), out nNoticeID))
            {
                return;
            }
            BindNotice();
        }
        else if (Request.Params["ID"] != null)
        {
            if (!int.TryParse(Request.Params["ID"].ToString(), out nPracticeNoticeID))
            {
                return;
            }
            BindPracticeNotice();
        }
    }

    private void BindNotice()
    {
        wan_Notice book_Notice = new wan_Notice();
        SqlDataReader reader = book_Notice.GetNoticeByID(nNoticeID);

        // Only the first row is used; with no row the labels keep their markup text, and the
        // reader is still closed below.
        if (reader.Read())
        {
            labNoticeTitle.Text = reader["NoticeTitle"].ToString();
            labNotice.Text = reader["NoticeBody"].ToString();
            labDate.Text = DateTime.Parse(reader["NoticeTime"].ToString()).ToShortDateString();
            labName.Text = "站内公告";
        }
        reader.Close();
    }

    private void BindPracticeNotice()
    {
        wan_Company book_Company = new wan_Company();
        SqlDataReader reader = book_Company.GetPracticeNoticeByID(nPracticeNoticeID);

        if (reader.Read())
        {
            labNoticeTitle.Text = reader["NoticeTitle"].ToString();
            labNotice.Text = reader["NoticeBody"].ToString();
            labDate.Text = DateTime.Parse(reader["NoticeTime"].ToString()).ToShortDateString();
            labName.Text = "代练吧公告";
        }
        reader.Close();
    }
}
