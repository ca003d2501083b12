/*
 * Shows one order, picked by the numeric ID query value, in one of two panels: a signed-in view,
 * which adds the BGameID, QQ and Mobile fields, and a signed-out view. ShowLogin and ShowUnLogin
 * read the same row through wan_Business.GetDetails and derive the same state and remaining-days
 * text; they differ only in which labels they fill. A missing or non-numeric ID leaves both panels
 * as the markup sets them.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Details : System.Web.UI.Page
{
    /// <summary>
    /// Holds the parsed ID for the Show methods; Page_Load must set it before either of them runs.
    /// </summary>
    private int nBusinessID = -1;
    protected void Page_Load(object sender, EventArgs e)
    {
        if (Request.QueryString["ID"] != null)
        {
            if (!int.TryParse(Request.QueryString["ID"].ToString(), out nBusinessID))
            { 
                return; 
            }
            // A null name from UserSite.LoginName selects the signed-out panel.
            string loginName = UserSite.LoginName();
            if (loginName != null)
            {
                panLogin.Visible = true;
                panUnLogin.Visible = false;
                ShowLogin();
                return;
            }
            else
            {
                panLogin.Visible = false;
                panUnLogin.Visible = true;
                ShowUnLogin();
                return;
            }    
        }
    }
    private void ShowLogin()
    {
        wan_Business business = new wan_Business();
        System.Data.SqlClient.SqlDataReader dr = business.GetDetails(nBusinessID);
        if (dr.Read())
        {
            labBusinessID1.Text = Server.HtmlEncode(dr["BusinessID"].ToString());
            // GameTask must begin with the day count followed by "天等级". Order.aspx builds it as
            // days + "天" + level text, so both pages must agree on this layout.
            int tianIndex = dr["GameTask"].ToString().IndexOf("天等级");
            int nDaysSum = int.Parse(dr["GameTask"].ToString().Substring(0, tianIndex));
            int nDelayDay = int.Parse(dr["DelayTime"].ToString());
            // Example: GameTask "5天等级..." with DelayTime "2" adds 7 days to GameStart to get the
            // end date.
            int nSumDays = nDaysSum + nDelayDay;
            DateTime dateTimeSum = (Convert.ToDateTime(dr["GameStart"].ToString())).AddDays(nSumDays);
            TimeSpan ts = dateTimeSum.Subtract(System.DateTime.Now);
            // Days truncates toward zero: 1.9 days left gives 1, and anything up to just under a
            // day past the end still gives 0.
            int nTS = ts.Days;
            DateTime dtTemp = Convert.ToDateTime(dr["GameStart"].ToString());
            // Started orders show "代练中" while State is 0 and the end is still ahead, or "已完成" with
            // "---" when State is 1. Orders not yet started show "已受理" and "---". Any other
            // combination leaves the label as the markup sets it.
            if (dtTemp <= System.DateTime.Now)
            {
                if (int.Parse(dr["State"].ToString()) == 0)
                {
                    if (dateTimeSum > DateTime.Now)
                    {
                        labState1.Text = "代练中";
                    }
                }
                else if (int.Parse(dr["State"].ToString()) == 1)
                {
                    labState1.Text = "已完成";
                    labTime1.Text = "---";
                }
            }
            else
            {
                labState1.Text = "已受理";
                labTime1.Text = "---";
            }
            // Runs last, so a non-negative day count replaces any "---" written above with the
            // remaining days.
            if (nTS >= 0)
            {
                labTime1.Text = "剩余" + ts.Days.ToString() + "天";
            }

            // Each field is HTML-encoded before it is shown.
            labBGameID.Text = Server.HtmlEncode(dr["BGameID"].ToString());
            labGameName1.Text = Server.HtmlEncode(dr["GameName"].ToString());
            labGameMessage1.Text = Server.HtmlEncode(dr["GameMessage"].ToString());
            labPracticeName1.Text = Server.HtmlEncode(dr["PracticeName"].ToString());
            labGameTask1.Text = Server.HtmlEncode(dr["GameTask"].ToString());
            labQQ.Text = Server.HtmlEncode(dr["QQ"].ToString());
            labMobile.Text = Server.HtmlEncode(dr["Mobile"].ToString());
            labCard1.Text = Server.HtmlEncode(dr["Card"].ToString());
            labAgreemet1.Text = Server.HtmlEncode(dr["Agreemet"].ToString());
            labCreateTime1.Text = Server.HtmlEncode(dr["CreateTime"].ToString());
            labUserName1.Text = Server.HtmlEncode(dr["UserName"].ToString());
        }
        dr.Close();
    }
    private void ShowUnLogin()
    {
        wan_Business business = new wan_Business();
        System.Data.SqlClient.SqlDataReader dr = business.GetDetails(nBusinessID);
        if (dr.Read())
        {
            labBusinessID.Text = Server.HtmlEncode(dr["BusinessID"].ToString());
            // Same end-date and state derivation as ShowLogin, written to the signed-out labels.
            int tianIndex = dr["GameTask"].ToString().IndexOf("天等级");
            int nDaysSum = int.Parse(dr["GameTask"].ToString().Substring(0, tianIndex));
            int nDelayDay = int.Parse(dr["DelayTime"].ToString());
            int nSumDays = nDaysSum + nDelayDay;
            DateTime dateTimeSum = (Convert.ToDateTime(dr["GameStart"].ToString())).AddDays(nSumDays);
            TimeSpan ts = dateTimeSum.Subtract(System.DateTime.Now);
            int nTS = ts.Days;
            DateTime dtTemp = Convert.ToDateTime(dr["GameStart"].ToString());
            if (dtTemp <= System.DateTime.Now)
            {
                if (int.Parse(dr["State"].ToString()) == 0)
                {
                    if (dateTimeSum > DateTime.Now)
                    {
                        labState.Text = "代练中";
                    }
                }
                else if (int.Parse(dr["State"].ToString()) == 1)
                {
                    labState.Text = "已完成";
                    labTime.Text = "---";
                }
            }
            else
            {
                labState.Text = "已受理";
                labTime.Text = "---";
            }
            if (nTS >= 0)
            {
                labTime.Text = "剩余" + ts.Days.ToString() + "天";
            }

            labGameName.Text = Server.HtmlEncode(dr["GameName"].ToString());
            labGameMessage.Text = Server.HtmlEncode(dr["GameMessage"].ToString());
            labPracticeName.Text = Server.HtmlEncode(dr["PracticeName"].ToString());
            labGameTask.Text = Server.HtmlEncode(dr["GameTask"].ToString());
            labCard.Text = Server.HtmlEncode(dr["Card"].ToString());
            labAgreemet.Text = Server.HtmlEncode(dr["Agreemet"].ToString());
            labCreateTime.Text = Server.HtmlEncode(dr["CreateTime"].ToString());
            labUserName.Text = Server.HtmlEncode(dr["UserName"].ToString());
        }
        dr.Close();
    }
}
