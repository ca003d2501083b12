/*
 * Admin order page for wan_Business records joined to their game names. A paged grid is bound from
 * a SQL string kept in Session["str"], which the search buttons replace and every pager button
 * reuses, so paging follows the most recent list or search. Check boxes named checkboxname feed a
 * batch delete and batch review updates, each of which rebinds the full list afterwards. An id
 * query string opens a detail panel for one order, and that panel is hidden on every load and
 * shown only when the id parses.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

public partial class Admin_dd : System.Web.UI.Page
{
    /// <summary>
    /// Helper object for every grid paging call, built once per page instance.
    /// </summary>
    AdminSite Admin_SQL = new AdminSite();
    string str = "";
    /// <summary>
    /// Order ID from the query string, or -1 after the panel is closed; being static, one value is
    /// held for the whole class rather than per request.
    /// </summary>
    private static int nBusinessID = -1;

    protected void Page_Load(object sender, EventArgs e)
    {
       
        // Hidden before the login and right checks, so a postback or a failed check never shows
        // the detail panel.
        panOrder.Visible = false;
        UserSite User = new UserSite();
        if (User.admin_NoTop(false))
        {
            return; //判断是否登陆
        }
        AdminSite Admin = new AdminSite();
        if (!Admin.AdminRole(2000))
        {
            Response.Redirect("Error.aspx");
            return;
        }
        if (!Page.IsPostBack)
        {
            if (Request.QueryString["id"] != null)
            {
                // A non-numeric id returns early, which also skips the button scripts and the grid
                // binding below; TryParse writes 0 into the field on failure.
                if (!int.TryParse(Request.QueryString["id"].ToString(), out nBusinessID))
                { return; }                //强制类型类转换成功则继续否则返回
                panOrder.Visible = true;
                BindOrderAll(nBusinessID);
            }
            // A false return from the client function slcNo_click cancels the submit, so each
            // batch button posts back only when it passes.
            btnDelete.Attributes["onclick"] = "return slcNo_click();";      //验证ID
            btnDown.Attributes["onclick"] = "return slcNo_click();";        //验证ID
            btnUp.Attributes["onclick"] = "return slcNo_click();";          //验证ID
            BindOrder();                                                    //刷新订单Grid
        }
    }
    /// <summary>
    /// 绑定全部的信息
    /// </summary>
    private void BindOrderAll(int nBusinessID)
    {
        // Fills the detail labels from the first row only, HTML-encoding each value; when no row
        // is found the labels keep whatever they held.
        wan_Business Order = new wan_Business();                //实例化Order类
        SqlDataReader DataReader = Order.GetBusinessByBusinessID(nBusinessID);       //Selete对应Order信息
        if (DataReader.Read())
        {
            labGameName.Text = Server.HtmlEncode(DataReader["GameName"].ToString());           //游戏名称
            labGameMessage.Text = Server.HtmlEncode(DataReader["GameMessage"].ToString());     //游戏描述
            labBGameID.Text = Server.HtmlEncode(DataReader["BGameID"].ToString());             //游戏账号
            labGameTask.Text = Server.HtmlEncode(DataReader["GameTask"].ToString());           //游戏任务
            labDelayTime.Text = Server.HtmlEncode(DataReader["DelayTime"].ToString());         //延时时间
            labGameStart.Text = Server.HtmlEncode(DataReader["GameStart"].ToString());         //游戏开始时间
            labModeTime.Text = Server.HtmlEncode(DataReader["ModeTime"].ToString());
            labQQ.Text = Server.HtmlEncode(DataReader["QQ"].ToString());                       //QQ
            labPhone.Text = Server.HtmlEncode(DataReader["Phone"].ToString());                 //电话
            labMobile.Text = Server.HtmlEncode(DataReader["Mobile"].ToString());               //手机
            labPracticeName.Text = Server.HtmlEncode(DataReader["PracticeName"].ToString());   //代练号
            labPracticeID.Text = Server.HtmlEncode(DataReader["PracticeID"].ToString());
            labPay.Text = Server.HtmlEncode(DataReader["Pay"].ToString());                     //赏金
            labCard.Text = Server.HtmlEncode(DataReader["Card"].ToString());                  //点卡
            labAgreemet.Text = Server.HtmlEncode(DataReader["Agreemet"].ToString());
        }
        DataReader.Close();                                                           //关闭Reader
    }

    private void BindOrder()
    {
        // Storing the unfiltered query in the session makes later pager clicks page through the
        // full list again.
        Session["str"] = "SELECT wan_Business.BusinessID,wan_Business.GameID,wan_Business.ShengHe,wan_Business.PracticeName,wan_Business.State,wan_Game.GameName,wan_Business.CreateTime FROM wan_Business INNER JOIN wan_Game ON wan_Game.GameID=wan_Business.GameID";      //数据库交互语句
        // Every binding path in this page uses this same helper call with the same pager controls.
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }

    //删除订单信息
    protected void btnDelete_Click(object sender, EventArgs e)
    {
        string strs = "";                               //定义字符串
        // checkboxname arrives as comma-separated IDs, e.g. "3,7,12" deletes orders 3, 7 and 12 in
        // that order.
        strs = Request.Form.Get("checkboxname");        //获得ID序号
        string deleteinfo = strs;                       //获得处理后字符串
        string[] strarry = deleteinfo.Split(',');       //用“，”分割成字符串组
        wan_Business Order = new wan_Business();          //实例化Order类
        try                                             //批量删除订单数据
        {
            // A non-numeric item or a failed delete jumps to the catch; orders deleted earlier in
            // the loop stay deleted, and the grid is not rebound.
            for (int i = 0; i < strarry.Length; i++)
            {
                Order.DeleteBusiness(Convert.ToInt32(strarry[i]));        //删除数据
            }
            BindOrder();                                   //刷新页面
            Response.Write("<script>alert('数据删除成功！');</script>");
        }
        catch (Exception)
        {
            Response.Write("<script>alert('数据删除失败！');</script>");
        }
    }
    protected void grvOrder_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        //显示所有行
        if (e.Row.RowType == DataControlRowType.DataRow)
        {
            // The hover script saves the row colour in a page-level currentcolor variable and
            // restores it on mouseout.
            e.Row.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#E4E4E4',this.style.fontWeight='';");
            e.Row.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor,this.style.fontWeight='';");
        }
        //确定删除时的提示
        LinkButton DeleteBtn = (LinkButton)e.Row.FindControl("deleteBtn");     //显示删除按钮
        // FindControl runs for every row type, so rows without a deleteBtn yield null and get no
        // confirm prompt.
        if (DeleteBtn != null)
        {
            DeleteBtn.Attributes.Add("onclick", "return confirm('你确定要删除所选择的数据项吗？');");
        }
    }
    protected void grvOrder_RowDeleting(object sender, GridViewDeleteEventArgs e)
    {

    }
    protected void grvOrder_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        // The command name is compared case-sensitively against "delete".
        if (e.CommandName == "delete")                                      //DELETE操作
        {
            wan_Business Order = new wan_Business();          //实例化Order类
            try
            {
                // CommandArgument must parse as an int; a parse error ends in the same failure
                // alert as a failed delete.
                Order.DeleteBusiness(int.Parse(e.CommandArgument.ToString()));        //删除数据
                BindOrder();
                Response.Write("<script>alert('数据删除成功！');</script>");
            }
            catch
            {
                Response.Write("<script>alert('数据删除失败！');</script>");
            }
        }
    }
    protected void btnUp_Click(object sender, EventArgs e)
    {
        string strs = "";                               //定义字符串
        strs = Request.Form.Get("checkboxname");        //获得ID序号
        string deleteinfo = strs;                       //获得处理后字符串
        string[] strarry = deleteinfo.Split(',');       //用“，”分割成字符串组
        wan_Business Order = new wan_Business();          //实例化Order类
        try                                             //批量更新审核状态
        {
            for (int i = 0; i < strarry.Length; i++)
            {
                // Sets the review flag ShengHe to 1 and records the acting admin's session UserID
                // with each order.
                Order.UpDateShengHe(Convert.ToInt32(strarry[i]), 1, int.Parse(Session["UserID"].ToString()));         //更新数据
            }
            BindOrder();                                   //刷新页面
            Response.Write("<script>alert('数据更新成功！');</script>");
        }
        catch (Exception)
        {
            Response.Write("<script>alert('数据更新失败！');</script>");
        }
    }
    protected void btnDown_Click(object sender, EventArgs e)
    {
        string strs = "";                               //定义字符串
        strs = Request.Form.Get("checkboxname");        //获得ID序号
        string deleteinfo = strs;                       //获得处理后字符串
        string[] strarry = deleteinfo.Split(',');       //用“，”分割成字符串组
        wan_Business Order = new wan_Business();          //实例化Order类
        try                                             //批量更新审核状态
        {
            for (int i = 0; i < strarry.Length; i++)
            {
                // Same batch flow as btnUp_Click but writes ShengHe 0; a failure part way keeps
                // the earlier updates.
                Order.UpDateShengHe(Convert.ToInt32(strarry[i]), 0, int.Parse(Session["UserID"].ToString()));         //更新数据
            }
            BindOrder();                                   //刷新页面
            Response.Write("<script>alert('数据更新成功！');</script>");
        }
        catch (Exception)
        {
            Response.Write("<script>alert('数据更新失败！');</script>");
        }
    }
    protected void linkBtn_Click(object sender, EventArgs e)
    {
        // Clears the selected order and hides the detail panel; the grid is not rebound.
        nBusinessID = -1;
        panOrder.Visible = false;
    }
    protected void btnBusinessID_Click(object sender, EventArgs e)
    {
        if (txtBusinessID.Text != "")
        {
            int nSearchID; //不是数字的订单号查不到订单
            // A non-numeric entry searches for BusinessID 0, e.g. "abc" builds WHERE
            // wan_Business.BusinessID='0'; the new query replaces Session["str"] for later paging.
            Session["str"] = "SELECT wan_Business.BusinessID,wan_Business.GameID,wan_Business.GameMessage,wan_Business.GameTask,wan_Business.State,wan_Game.GameName,wan_Business.PracticeName,wan_Business.ShengHe,wan_Business.CreateTime FROM wan_Business INNER JOIN wan_Game ON wan_Game.GameID=wan_Business.GameID WHERE wan_Business.BusinessID='" + (int.TryParse(txtBusinessID.Text.Trim(), out nSearchID) ? nSearchID : 0) + "'";      //数据库交互语句
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
        // The search box is cleared whether or not a search ran.
        txtBusinessID.Text = "";
    }
    protected void btnPracticeName_Click(object sender, EventArgs e)
    {
        if (txtPracticeName.Text != "")
        {
            // Single quotes are doubled before the name goes into the SQL literal, e.g. O'Neil
            // becomes O''Neil.
            Session["str"] = "SELECT wan_Business.BusinessID,wan_Business.GameID,wan_Business.GameMessage,wan_Business.GameTask,wan_Business.State,wan_Game.GameName,wan_Business.PracticeName,wan_Business.ShengHe,wan_Business.CreateTime FROM wan_Business INNER JOIN wan_Game ON wan_Game.GameID=wan_Business.GameID WHERE wan_Business.PracticeName='" + txtPracticeName.Text.Replace("'", "''") + "'";      //数据库交互语句
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
        txtPracticeName.Text = "";
    }
    //首页
    protected void FistPage_Click(object sender, EventArgs e)
    {
        // Each pager handler sets PageIndex before rebinding, so the helper shows the chosen page
        // of the stored query.
        grvOrder.PageIndex = 0;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    //上一页
    protected void PrevPage_Click(object sender, EventArgs e)
    {
        // Prev and next move only while another page exists in that direction; at either end the
        // click does nothing.
        if (grvOrder.PageIndex > 0)
        {
            grvOrder.PageIndex -= 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }
    //下一页
    protected void NextPage_Click(object sender, EventArgs e)
    {
        if (grvOrder.PageIndex < grvOrder.PageCount - 1)
        {
            grvOrder.PageIndex += 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }
    //末页
    protected void LastPage_Click(object sender, EventArgs e)
    {
        // Jumps to the last page as counted by the grid's current PageCount.
        grvOrder.PageIndex = grvOrder.PageCount - 1;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    //GO
    protected void GoToPage_Click(object sender, EventArgs e)
    {
        int int4Page = 0;
        // Input that is not numeric falls back to page 1.
        if (!Admin_SQL.IsNumeric(FreePage.Text))
        {
            int4Page = 1;
        }
        else
        {
            int4Page = int.Parse(FreePage.Text);
        }
        //检测GO栏输入值是否安全
        if (int4Page < 1)
        {
            int4Page = 1;
        }
        else if (int4Page > grvOrder.PageCount)
        {
            int4Page = grvOrder.PageCount;
        }
        // The 1-based entry is clamped to 1..PageCount and turned into a 0-based index, e.g. with
        // 5 pages an entry of 9 becomes page 5, index 4, and 0 becomes page 1, index 0.
        grvOrder.PageIndex = int4Page - 1;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
}
