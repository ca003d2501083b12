/*
 * Shows the full details of one guarantee order to a logged-in admin. Page_Load binds the single
 * joined row for the numeric BusinessID in the query string to Repeater1; the row joins the order,
 * its owning user and its game. Repeater1_ItemDataBound then fills the remaining-time, settlement
 * and progress labels. All three derive from GameStart plus the day count at the front of GameTask
 * plus DelayTime.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.Common;

public partial class Admin_dlddshowN : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite User = new UserSite();
        if (User.admin_NoTop(false))
        {
            return; //判断是否登陆
        }
        if (!Page.IsPostBack)
        {
            // A missing, empty or non-numeric BusinessID leaves the repeater unbound, so the page
            // shows no order.
            if (Request.QueryString["BusinessID"] != null && Request.QueryString["BusinessID"] != "")     //查看单一单的信息
            {
                int nBusinessID;
                if (int.TryParse(Request.QueryString["BusinessID"].ToString(), out nBusinessID))
                {
                    string str = "select GameName,UserName,GameMessage,DelayTime,GameTask,GameStart,BGameID,ModeTime,QQ,Mobile,Phone,PracticeName,PracticeID,Pay,Card,Agreemet,CreateTime,wan_Business.State,JieSuan from wan_Business,wan_Admin,wan_Game where wan_Business.UserID=wan_Admin.UserID and wan_Game.GameID=wan_Business.GameID and BusinessID=" + nBusinessID;        //数据库查询语句
                    AdminSite Admin = new AdminSite();                                      //实例Admin操作类
                    // Binding straight from the data reader means each item's DataItem is a
                    // DbDataRecord, which the item handler casts to.
                    Repeater1.DataSource = Admin.Data_Reader(str);                          //Repeater绑定数据源
                    Repeater1.DataBind();                               //Repeater绑定开始
                    // Data_Close follows DataBind because binding consumes the open reader.
                    Admin.Data_Close();
                }
            }
        }
    }
    protected void Repeater1_ItemDataBound(object sender, RepeaterItemEventArgs e)
    {
        if (e.Item.ItemType == ListItemType.Item || e.Item.ItemType == ListItemType.AlternatingItem)
        {
            DbDataRecord dr = (DbDataRecord)e.Item.DataItem;
            Literal Time = (Literal)e.Item.FindControl("UnderTime");                    //剩余时间
            Literal JinDu = (Literal)e.Item.FindControl("JinDuState");                  //进度状态
            Literal JieSuanState = (Literal)e.Item.FindControl("JieSuanState");                  //结算状态
            //进度运行时间计算
            int pos = dr["GameTask"].ToString().IndexOf("天等级");
            int sunTask = int.Parse(dr["GameTask"].ToString().Substring(0, pos));     //游戏天数
            int sunDelay = int.Parse(dr["DelayTime"].ToString());                       //延时天数
            int sunAllTime = sunTask + sunDelay;                                        //延时天数+游戏天数
            DateTime GameS = Convert.ToDateTime(dr["GameStart"].ToString()).AddDays(sunAllTime);        //开始时间+游戏天数+延时天数
            // span.Days truncates toward zero. A deadline 36 hours away shows 剩余1天, and one 10
            // hours past still shows 剩余0天. At 50 hours past Days is -2, and Duration turns that
            // into 超时2天.
            TimeSpan span = GameS.Subtract(DateTime.Now);
            if (span.Days >= 0)
            {
                Time.Text = "剩余" + span.Days.ToString() + "天";               //显示剩余时间
            }
            else
            {
                Time.Text = "<span style='color:#FF0000'>超时" + (span.Duration()).Days.ToString() + "天</span>"; //转换为正数并且显示加红
            }
            // A JieSuan value other than 0 or 1 leaves the settlement label empty.
            if (Convert.ToInt32(dr["JieSuan"].ToString()) == 0)
            {
                JieSuanState.Text = "<span style='color:#FF0000'>未结算</span>";
            }
            else if (Convert.ToInt32(dr["JieSuan"].ToString()) == 1)
            {
                JieSuanState.Text = "已结算";
            }
            // An order not yet started shows 已受理. A started order with State 0 compares the same
            // deadline GameS with the current time, and State 1 shows as finished.
            if (Convert.ToDateTime(dr["GameStart"].ToString()) <= DateTime.Now)  //已开始
            {
                if (int.Parse(dr["State"].ToString()) == 0)
                {
                    if (GameS > DateTime.Now)
                    {
                        JinDu.Text = "<span style='color:#009900'>代练中</span>";
                    }
                    else
                    {
                        JinDu.Text = "<span style='color:#FF0000'>超时未完成</span>";
                    }
                }
                else if (int.Parse(dr["State"].ToString()) == 1)
                {
                    JinDu.Text = "<span style='color:#0000FF'>已完成</span>";
                }
            }
            else
            {
                JinDu.Text = "已受理";
            }
        }
    }
}
