/*
 * Manages wan_Pay payment rows: it lists them joined with bank, admin and business, filters them,
 * flips a row's State, deletes rows and adds new payments. Access requires admin_NoTop(false) to
 * return false and AdminRole(2001) to pass. As on the other admin pages, the current list query
 * lives in Session["str"]. Filter and add handlers replace it, the pager handlers only move
 * PageIndex, and all of them rebind grvOrder through GridView_BindPage. A numeric id in the query
 * string also fills panOrder with one business's details. The panel is hidden at the start of
 * every request.
 */
using System;
using System.Data.SqlClient;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_wanPay:System.Web.UI.Page {
    
    /// <summary>
    /// Being static, this field holds one value for the whole application, not one per page or
    /// user. Page_Load writes it, and State and Button4_Click use their own parameter or local with
    /// the same name.
    /// </summary>
    private static int nBusinessID = -1;
    
    private AdminSite Admin_SQL = new AdminSite();
    
    private string str = "";
    
    protected void Page_Load(object sender, System.EventArgs e) {
        // 在此处放置用户代码以初始化页面
        panOrder.Visible = false;
        // Set on every request, before the access checks, so the bulk delete always asks
        // slcNo_click first.
        btnDelete.Attributes["onclick"] = "return slcNo_click();";
        UserSite myPage = new UserSite();
        if (myPage.admin_NoTop(false))
        {
            return;
        }
        AdminSite myAdmin = new AdminSite();
        if (!myAdmin.AdminRole(2001))
        {
            this.Response.Redirect("Error.aspx");
            return;
        }
        if (!this.Page.IsPostBack)
        {
            if (Request.QueryString["id"] != null)
            {
                // TryParse writes 0 on failure and the method returns. The bank list and
                // Session["str"] are then not set, and the grid is left unbound.
                if (!int.TryParse(Request.QueryString["id"].ToString(), out nBusinessID))
                {
                    return;
                }
                panOrder.Visible = true;
                this.BindOrderAll(nBusinessID);
            }
            this.BindBank();
            // This is the unfiltered list; the pager and delete handlers later reuse whatever
            // query is stored here.
            Session["str"] = "SELECT wan_Pay.BusinessID,wan_Pay.State,wan_Pay.BankID,wan_Pay.PayID,wan_Pay.PayTime,wan_Pay.PayName,wan_Pay.Money,wan_Pay.State,wan_Bank.BankName,wan_Admin.UserName FROM wan_Pay,wan_Admin,wan_Bank,wan_Business WHERE wan_Pay.BankID=wan_Bank.BankID AND wan_Business.UserID=wan_Admin.UserID AND wan_Business.BusinessID=wan_Pay.BusinessID";
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }
    
    // -------------------------------------------------
    // Function:	BindBank() 绑定所有银行
    // Input:		
    // Returns:		NULL
    // Description:	绑定代练吧汇款信息的所有银行
    // -------------------------------------------------
    private void BindBank()
    {
        wan_Join wan_Join1 = new wan_Join();
        SqlDataReader sdrBank = wan_Join1.GetBank();
        ddlBank.DataTextField = "BankName";
        ddlBank.DataValueField = "BankID";
        // The reader is closed only after DataBind, which is where the dropdown reads it.
        ddlBank.DataSource = sdrBank;
        ddlBank.DataBind();
        sdrBank.Close();
        // The date box defaults to today, formatted as yyyy-MM-dd, ready for the add form.
        txtPayTime.Text = System.DateTime.Now.ToString("yyyy-MM-dd");
    }
    
    // -------------------------------------------------
    // Function:	首页按钮
    // -------------------------------------------------
    protected void FistPage_Click(object sender, EventArgs e)
    { 
        this.grvOrder.PageIndex = 0;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    
    // -------------------------------------------------
    // Function:	上一页按钮
    // -------------------------------------------------
    protected void PrevPage_Click(object sender, EventArgs e)
    {
        if (this.grvOrder.PageIndex > 0)
        {
            this.grvOrder.PageIndex -= 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }
    
    // -------------------------------------------------
    // Function:	下一页按钮
    // -------------------------------------------------
    protected void NextPage_Click(object sender, EventArgs e)
    {
        if (this.grvOrder.PageIndex < this.grvOrder.PageCount - 1)
        {
            this.grvOrder.PageIndex += 1;
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
        }
    }
    
    // -------------------------------------------------
    // Function:	尾页按钮
    // -------------------------------------------------
    protected void LastPage_Click(object sender, EventArgs e)
    {
        this.grvOrder.PageIndex = (this.grvOrder.PageCount - 1);
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    
    // -------------------------------------------------
    // Function:	GoToPage按钮
    // -------------------------------------------------
    protected void GoToPage_Click(object sender, EventArgs e)
    {
        int i = 0;

        if (Admin_SQL.IsNumeric(FreePage.Text) == false)
        {
            i = 1;
        }
        else
        {
            i = int.Parse(FreePage.Text);
        }

        // Input that is non-numeric or 1 or below gives page 1, and larger numbers are capped at
        // PageCount. With 4 pages, "7" gives PageIndex 3.
        if (i <= 1)
        {
            i = 1;
        }
        else if (i > grvOrder.PageCount)
        {
            i = grvOrder.PageCount;
        }
        grvOrder.PageIndex = i - 1;
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    
    /// <summary>
    /// Builds an HTML status fragment for one business. It returns an empty string when no row is
    /// found or State is neither 0 nor 1.
    /// </summary>
    protected string State(int nBusinessID)
    {
        string str = "";
        wan_Business wan_Business1 = new wan_Business();
        SqlDataReader sdrBusiness = wan_Business1.GetBusinessTwo(nBusinessID);
        if (sdrBusiness.Read())
        {
            // A business whose GameStart is still in the future shows the plain accepted text.
            if (Convert.ToDateTime(sdrBusiness["GameStart"].ToString()) <= System.DateTime.Now)
            {
                if (int.Parse(sdrBusiness["State"].ToString()) == 0)
                {
                    // The day count is the leading number of GameTask before the marker 天等级. If
                    // the marker is absent, IndexOf returns -1 and Substring throws.
                    int chaDate = sdrBusiness["GameTask"].ToString().IndexOf("天等级");
                    int day1 = int.Parse(sdrBusiness["GameTask"].ToString().Substring(0, chaDate));
                    int delayTime = int.Parse(sdrBusiness["DelayTime"].ToString());
                    int day2 = day1 + delayTime;
                    // Example: a GameTask starting "10" and a DelayTime of 2 give a deadline of
                    // GameStart plus 12 days. Before that moment the status is green in-progress;
                    // after it, red overdue.
                    DateTime endDate = Convert.ToDateTime(sdrBusiness["GameStart"].ToString()).AddDays(day2);
                    if (endDate > System.DateTime.Now)
                    {
                        str = "<span style='color:#009900'>代练中</span>";
                    }
                    else
                    {
                        str = "<span style='color:#FF0000'>超时未完成</span>";
                    }
                }
                else if (int.Parse(sdrBusiness["State"].ToString()) == 1)
                {
                    str = "<span style='color:#0000FF'>已完成</span>";
                }
            }
            else
            {
                str = "已受理";
            }
        }
        sdrBusiness.Close();
        return str;
    }
    
    // -------------------------------------------------
    // Function:	删除按钮
    // -------------------------------------------------
    protected void btnDelete_Click(object sender, EventArgs e)
    {
        string grvOrderID = "";
        // Checked boxes post comma-joined BusinessID values under checkboxname.
        grvOrderID = Request.Form.Get("checkboxname");
        string[] BusinessID = grvOrderID.Split(',');
        int i;
        try
        {
            for (i = 0; i < BusinessID.Length; i++)
            {
                // Each value removes every wan_Pay row for that business, not a single payment.
                // Convert.ToInt32 throws on a non-numeric value.
                string strDelete = "DELETE wan_Pay WHERE BusinessID=" + Convert.ToInt32(BusinessID[i]) + "";
                Admin_SQL.SQL_Execute(strDelete);
            }
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            Response.Write("<script>alert('数据删除成功！');</script>");
        }
        catch(Exception SQLExc)
        {
            // Unlike the row delete, a failure here is rethrown with the same message instead of
            // being shown in an alert, and deletes already done stay done.
            throw new Exception(SQLExc.Message, SQLExc);
        }
    }
    
    protected void linkBtn_Click(object sender, EventArgs e)
    {
    }
    
    /// <summary>
    /// GridView raises RowDeleting for the "delete" command and throws if it is unhandled, so this
    /// handler stays even though it is empty.
    /// </summary>
    protected void grvOrder_RowDeleting(object sender, GridViewDeleteEventArgs e)
    {
        
    }
    
    // -------------------------------------------------
    // Function:	行命令事件，获取事件生成的相关参数
    // -------------------------------------------------
    protected void grvOrder_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        AdminSite stateSql = new AdminSite();
        if (e.CommandName == "delete")
        {
            try
            {
                // Deletes all payments of the clicked row's business, because the argument is a
                // BusinessID.
                str = "DELETE wan_Pay WHERE BusinessID=" + Convert.ToInt32(e.CommandArgument.ToString()) + "";
                Admin_SQL.SQL_Execute(str);
                this.Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
                Response.Write("<script>alert('数据删除成功！');</script>");
            }
            catch (Exception SQLExc)
            {

                Response.Write("<script>alert('数据删除失败！');</script>");
            }
        }
        if (e.CommandName == "payBack")
        {
            // The argument is parsed as an integer before it is placed in the query.
            string strTask = "SELECT State FROM wan_Pay WHERE PayID='"+int.Parse(e.CommandArgument.ToString())+"'";
            SqlDataReader sdrPay = stateSql.Data_Reader(strTask);
            if (sdrPay.Read())
            {
                // The update runs on a separate AdminSite instance while the stateSql reader is
                // still open.
                AdminSite updateSql = new AdminSite();
                // State flips 1 to 0 or 0 to 1. Any other value leaves the row untouched and the
                // grid is not rebound.
                if (sdrPay["State"].ToString() == "1")
                {
                    updateSql.SQL_Execute("UPDATE wan_Pay SET State=0 WHERE PayID=" + int.Parse(e.CommandArgument.ToString()));
                    // After a flip the list resets to the unfiltered query, so any active filter
                    // is dropped.
                    Session["str"] = "SELECT wan_Pay.BusinessID,wan_Pay.State,wan_Pay.BankID,wan_Pay.PayID,wan_Pay.PayTime,wan_Pay.PayName,wan_Pay.Money,wan_Pay.State,wan_Bank.BankName,wan_Admin.UserName FROM wan_Pay,wan_Admin,wan_Bank,wan_Business WHERE wan_Pay.BankID=wan_Bank.BankID AND wan_Business.UserID=wan_Admin.UserID AND wan_Business.BusinessID=wan_Pay.BusinessID";
                    Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
                }
                else if (sdrPay["State"].ToString() == "0")
                {
                    updateSql.SQL_Execute("UPDATE wan_Pay SET State=1 WHERE PayID=" + int.Parse(e.CommandArgument.ToString()));
                    Session["str"] = "SELECT wan_Pay.BusinessID,wan_Pay.State,wan_Pay.BankID,wan_Pay.PayID,wan_Pay.PayTime,wan_Pay.PayName,wan_Pay.Money,wan_Pay.State,wan_Bank.BankName,wan_Admin.UserName FROM wan_Pay,wan_Admin,wan_Bank,wan_Business WHERE wan_Pay.BankID=wan_Bank.BankID AND wan_Business.UserID=wan_Admin.UserID AND wan_Business.BusinessID=wan_Pay.BusinessID";
                    Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
                }
            }
            sdrPay.Close();
        }
    }
    
    // -------------------------------------------------
    // Function:	行绑定事件，生成删除确认对话框
    // -------------------------------------------------
    protected void grvOrder_RowDataBound(object sender, GridViewRowEventArgs e)
    {
        // FindControl returns null on header and footer rows, hence the check.
        LinkButton lnkDelete = (LinkButton)e.Row.FindControl("deleteBtn");
        if (lnkDelete != null)
        {
            lnkDelete.Attributes.Add("onclick", "return confirm('你确定要删除所选择的数据项吗？');");
        }
        if (e.Row.RowType == DataControlRowType.DataRow)
        {
            // The row's previous colour is saved in the page-wide script variable currentcolor so
            // onmouseout can restore it.
            e.Row.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#E4E4E4',this.style.fontWeight='';");
            e.Row.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor,this.style.fontWeight='';");
        }
    }
    
    // -------------------------------------------------
    // Function:	BindOrderAll(int nBusinessID) 绑定所有订单
    // Input:		要绑定订单ID
    // Returns:		
    // Description:	根据指定的订单ID绑定订单信息
    // -------------------------------------------------
    private void BindOrderAll(int nBusinessID)
    {
        wan_Business wan_Business1 = new wan_Business();
        // Each column is HTML-encoded into its label. If no row is found, the labels keep the
        // values they had before.
        SqlDataReader sdrOrder = wan_Business1.GetBusinessByBusinessID(nBusinessID);
        if(sdrOrder.Read())
        {
            labGameName.Text = Server.HtmlEncode(sdrOrder["GameName"].ToString());
            labGameMessage.Text = Server.HtmlEncode(sdrOrder["GameMessage"].ToString());
            labBGameID.Text = Server.HtmlEncode(sdrOrder["BGameID"].ToString());
            labGameTask.Text = Server.HtmlEncode(sdrOrder["GameTask"].ToString());
            labDelayTime.Text = Server.HtmlEncode(sdrOrder["DelayTime"].ToString());
            labGameStart.Text = Server.HtmlEncode(sdrOrder["GameStart"].ToString());
            labModeTime.Text = Server.HtmlEncode(sdrOrder["ModeTime"].ToString());
            labQQ.Text = Server.HtmlEncode(sdrOrder["QQ"].ToString());
            labPhone.Text = Server.HtmlEncode(sdrOrder["Phone"].ToString());
            labMobile.Text = Server.HtmlEncode(sdrOrder["Mobile"].ToString());
            labPracticeName.Text = Server.HtmlEncode(sdrOrder["PracticeName"].ToString());
            labPracticeID.Text = Server.HtmlEncode(sdrOrder["PracticeID"].ToString());
            labPay.Text = Server.HtmlEncode(sdrOrder["Pay"].ToString());
            labCard.Text = Server.HtmlEncode(sdrOrder["Card"].ToString());
            labAgreemet.Text = Server.HtmlEncode(sdrOrder["Agreemet"].ToString());
        }
        sdrOrder.Close();
    }
    //订单号查询按钮单击事件
    protected void btnBusinessID_Click(object sender, EventArgs e)
    {
        // Empty input leaves the current query as it is, and the box is cleared in every case.
        if (txtBusinessID.Text != "")
        {
            string BusinessID = Admin_SQL.FiltChar(txtBusinessID.Text);
            int nSearchID; //不是数字的订单号查不到订单
            // A non-numeric id becomes 0, so the filter matches only a business whose id is 0.
            Session["str"] = "SELECT wan_Pay.BusinessID,wan_Pay.BankID,wan_Pay.State,wan_Pay.PayID,wan_Pay.PayTime,wan_Pay.PayName,wan_Pay.Money,wan_Pay.State,wan_Bank.BankName,wan_Admin.UserName FROM wan_Pay,wan_Admin,wan_Bank,wan_Business WHERE wan_Pay.BankID=wan_Bank.BankID AND wan_Business.UserID=wan_Admin.UserID AND wan_Business.BusinessID=wan_Pay.BusinessID AND wan_Business.BusinessID=" + (int.TryParse(BusinessID.Trim(), out nSearchID) ? nSearchID : 0) + "";
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);

        }
        txtBusinessID.Text = "";
    }
    protected void btnPayTime_Click(object sender, EventArgs e)
    {
        HiddenField hidd = new HiddenField();
        // The chosen date comes from the hidden field "hidd" inside datex1. DateTime.Parse throws
        // if it is empty or not a date.
        hidd = (HiddenField)datex1.FindControl("hidd");
        int day;
        day = DateTime.Parse(hidd.Value).Day;
        int month;
        month = DateTime.Parse(hidd.Value).Month;
        int year;
        year = DateTime.Parse(hidd.Value).Year;
        // Matching on day, month and year of PayTime selects every payment made on that calendar
        // date, whatever the time.
        Session["str"] = "SELECT wan_Pay.BusinessID,wan_Pay.BankID,wan_Pay.State,wan_Pay.PayTime,wan_Pay.PayID,wan_Pay.PayName,wan_Pay.Money,wan_Pay.State,wan_Bank.BankName,wan_Admin.UserName FROM wan_Pay,wan_Admin,wan_Bank,wan_Business WHERE wan_Pay.BankID=wan_Bank.BankID AND wan_Business.UserID=wan_Admin.UserID AND wan_Business.BusinessID=wan_Pay.BusinessID AND Day(wan_Pay.PayTime)=" + day + " AND Month(wan_Pay.PayTime)=" + month + " AND Year(wan_Pay.PayTime)=" + year + "";
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    protected void btnBank_Click(object sender, EventArgs e)
    {
        panOrder.Visible = false;
        // The redirect arrives as a fresh GET, so Page_Load rebuilds the unfiltered list and the
        // empty order panel.
        Response.Redirect("wanPay.aspx");
    }
    protected void btnOnline_Click(object sender, EventArgs e)
    {
        panOrder.Visible = false;
        Response.Redirect("Online.aspx");
    }
    protected void btnNoOrder_Click(object sender, EventArgs e)
    {
        panOrder.Visible = false;
        // Lists payments whose business has State 0.
        Session["str"] = "SELECT wan_Pay.BusinessID,wan_Pay.BankID,wan_Pay.State,wan_Pay.PayTime,wan_Pay.PayID,wan_Pay.PayName,wan_Pay.Money,wan_Pay.State,wan_Bank.BankName,wan_Admin.UserName FROM wan_Pay,wan_Admin,wan_Bank,wan_Business WHERE wan_Pay.BankID=wan_Bank.BankID AND wan_Business.UserID=wan_Admin.UserID AND wan_Business.BusinessID=wan_Pay.BusinessID AND wan_Business.State=0";
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    
    protected void btnOrder_Click(object sender, EventArgs e)
    {
        panOrder.Visible = false;
        // Lists payments whose own State is 0.
        Session["str"] = "SELECT wan_Pay.BusinessID,wan_Pay.BankID,wan_Pay.State,wan_Pay.PayTime,wan_Pay.PayID,wan_Pay.PayName,wan_Pay.Money,wan_Pay.State,wan_Bank.BankName,wan_Admin.UserName FROM wan_Pay,wan_Admin,wan_Bank,wan_Business WHERE wan_Pay.BankID=wan_Bank.BankID AND wan_Business.UserID=wan_Admin.UserID AND wan_Business.BusinessID=wan_Pay.BusinessID AND wan_Pay.State=0";
        Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
    }
    
    // -------------------------------------------------
    // Function:	添加按钮添加代练吧汇款信息
    // -------------------------------------------------
    protected void Button4_Click(object sender, EventArgs e)
    {
        // All four fields must be filled. If any is empty, nothing happens and no message is
        // shown.
        if (txtBusiness.Text != "" && txtPayName.Text != "" && txtMoney.Text != "" && txtPayTime.Text != "")
        {
            // These parses are outside any try, so a non-numeric business id or an unreadable date
            // throws.
            int nBankID = int.Parse(ddlBank.SelectedValue);
            int nBusinessID=int.Parse(txtBusiness.Text);
            // Single quotes are doubled in the name and amount because both go inside quoted SQL
            // literals.
            string strPayName=txtPayName.Text.Replace("'", "''");
            string txtmonyStr=txtMoney.Text.Replace("'", "''");
            DateTime dtPayTime=DateTime.Parse(txtPayTime.Text);
            
            // BankID and BusinessID are written as quoted text, and PayTime uses DateTime's
            // default string form under the current culture. State is not among the columns
            // supplied.
            string strInertBank = "INSERT wan_Pay (BusinessID,BankID,PayName,Money,PayTime) VALUES ('" + nBusinessID + "','" + nBankID + "','" + strPayName + "','" + txtmonyStr + "','" + dtPayTime + "')";
            Admin_SQL.SQL_Execute(strInertBank);
            // After the insert the list resets to the unfiltered query so the new row can appear.
            Session["str"] = "SELECT wan_Pay.BusinessID,wan_Pay.State,wan_Pay.BankID,wan_Pay.PayID,wan_Pay.PayTime,wan_Pay.PayName,wan_Pay.Money,wan_Pay.State,wan_Bank.BankName,wan_Admin.UserName FROM wan_Pay,wan_Admin,wan_Bank,wan_Business WHERE wan_Pay.BankID=wan_Bank.BankID AND wan_Business.UserID=wan_Admin.UserID AND wan_Business.BusinessID=wan_Pay.BusinessID";
            Admin_SQL.GridView_BindPage(Session["str"].ToString(), grvOrder, false, FistPage, PrevPage, NextPage, LastPage, FreePage, GoToPage, SumPage, FenList);
            // The date box is not cleared, so it keeps the last value for the next entry.
            txtPayName.Text = "";
            txtMoney.Text = "";
            txtBusiness.Text = "";
            Response.Write("<script>alert('代练吧汇款信息添加成功');</script>");
        }
    }
}
