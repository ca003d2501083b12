/*
 * Wraps one SQL Server connection per instance and builds on it the queries, data-binding, paging,
 * permission and HTML helpers used by admin pages. The connection field is shared by every method:
 * Data_Open opens it only when closed, the reader and table helpers run SQL on it, and Data_Close
 * shuts it. Binding methods fetch a SqlDataReader or a DataTable depending on a flag, call
 * DataBind, and then close the connection. Methods that return a reader leave the connection open,
 * so callers must read everything before calling Data_Close. The remaining methods return HTML
 * fragments, counts or names taken from single-row lookups.
 */
using System;
using System.Text;
using System.Data.SqlClient;
using System.Data;
using System.Configuration;
using System.Web;
using System.Web.UI.WebControls;
/// <summary>
///AdminSite 的摘要说明
/// </summary>
public class AdminSite
{
    /// <summary>
    /// Built from the SQLCONNECTIONSTRING entry in configuration; each AdminSite object owns its
    /// own connection, and every method below reuses it rather than creating another.
    /// </summary>
    private SqlConnection conn = new SqlConnection(ConfigurationManager.ConnectionStrings["SQLCONNECTIONSTRING"].ConnectionString);
    public AdminSite()
    {
    }
    /// <summary>
    /// 打开数据库
    /// </summary>
    public void Data_Open()
    {
        //判断连接数据库的状况是否关闭
        //如果关闭，则打开数据库 

        if (conn.State == ConnectionState.Closed)
        {//State属性为关闭状态，注意状态0，1分别是关闭和打开
            // Checking the state lets any helper call Data_Open even when an earlier step left the
            // connection open, since Open on an already open SqlConnection throws
            // InvalidOperationException.
            this.conn.Open();
        }
    }
    /// <summary>
    /// 数据库关闭
    /// </summary>
    public void Data_Close()
    {
        // Closing only when the state is Open makes repeated calls harmless, which matters because
        // several methods call Data_Close on more than one path.
        if (conn != null && conn.State == ConnectionState.Open)
        {
            this.conn.Close();
        }
    }

    /// <summary>
    /// 将结果作为SqlDataReader返回
    /// </summary>
    /// <param name="sqlstr"></param>
    /// <returns></returns>
    public SqlDataReader Data_Reader(string sqlstr)
    {
        Data_Open();
        SqlCommand cmd = new SqlCommand();
        cmd.Connection = this.conn;
        cmd.CommandText = sqlstr;
        // The reader is returned with the connection still open; it can only be read until
        // Data_Close runs, so the caller must finish with it first.
        return cmd.ExecuteReader();
    }
    /// <summary>
    /// 带一个参数执行查询，将结果作为SqlDataReader返回
    /// </summary>
    /// <param name="sqlstr"></param>
    /// <param name="ParamName"></param>
    /// <param name="ParamValue"></param>
    /// <returns></returns>
    private SqlDataReader Data_Reader(string sqlstr, string ParamName, string ParamValue)
    {
        Data_Open();
        SqlCommand cmd = new SqlCommand();
        cmd.Connection = this.conn;
        cmd.CommandText = sqlstr;
        // A null value is sent as DBNull.Value, because AddWithValue cannot infer a type from
        // null; a string value becomes an nvarchar parameter.
        cmd.Parameters.AddWithValue(ParamName, (object)ParamValue ?? DBNull.Value);
        return cmd.ExecuteReader();
    }
    /// <summary>
    /// 返回结果集 
    /// </summary>
    /// <param name="sqlstr"></param>
    /// <returns></returns>
    public DataTable Data_Table(string sqlstr)
    {
        Data_Open();

        // The connection is already open from Data_Open, so Fill leaves it open afterwards and the
        // caller still has to call Data_Close.
        SqlDataAdapter da = new SqlDataAdapter(sqlstr, this.conn);
        DataSet ds = new DataSet();
        DataTable dt = new DataTable();
        da.Fill(ds, "table");
        // The filled table is named "table" and read back by that name, so only the first result
        // set of sqlstr is returned.
        dt = ds.Tables["table"];
        return dt;

    }

    /// <summary>
    /// GridView绑定函数 
    /// </summary>
    /// <param name="sqlstr"></param>
    /// <param name="GridName"></param>
    /// <param name="ReaderWay"></param>
    /// 
    public void GridView_Bind(string sqlstr, GridView GridName, bool ReaderWay)
    {
        // True binds a forward-only reader, and false binds an in-memory DataTable; in both
        // branches the connection is closed only after DataBind has consumed the source.
        if (ReaderWay == true)
        {
            GridName.DataSource = this.Data_Reader(sqlstr);
            GridName.DataBind();
            Data_Close();
        }
        else
        {
            GridName.DataSource = this.Data_Table(sqlstr);
            GridName.DataBind();
            Data_Close();
        }
    }
    /// <summary>
    /// CheckBoxList绑定函数 
    /// </summary>
    /// <param name="sqlstr"></param>
    /// <param name="CheckBoxName"></param>
    /// <param name="ReaderWay"></param>
    /// <param name="DataTextField"></param>
    /// <param name="DataValueField"></param>
    /// 
    public void CheckBoxList_Bind(string sqlstr, CheckBoxList CheckBoxName, bool ReaderWay, string DataTextField, string DataValueField)
    {
        if (ReaderWay == true)
        {
            CheckBoxName.DataSource = this.Data_Reader(sqlstr);
            // DataTextField and DataValueField must name columns returned by sqlstr, or DataBind
            // throws.
            CheckBoxName.DataTextField = DataTextField;
            CheckBoxName.DataValueField = DataValueField;
            CheckBoxName.DataBind();
            Data_Close();
        }
        else
        {

            CheckBoxName.DataSource = this.Data_Table(sqlstr);
            CheckBoxName.DataTextField = DataTextField;
            CheckBoxName.DataValueField = DataValueField;
            CheckBoxName.DataBind();
            Data_Close();
        }
    }

    /// <summary>
    /// GridView绑定分页函数，用于实现分页功能，要求事先创建好上、下、首、尾等等按钮共6个LinkButton修改之后程序自动判断这些LinkButton之后进行绑定了。 
    /// </summary>
    /// <param name="sqlstr"></param>
    /// <param name="GridName"></param>
    /// <param name="ReaderWay"></param>
    /// <param name="FistPage"></param>
    /// <param name="PrevPage"></param>
    /// <param name="NextPage"></param>
    /// <param name="LastPage"></param>
    /// <param name="GoToPage"></param>
    /// <param name="FreePage"></param>
    /// <param name="SumPage"></param>
    /// <param name="FenList"></param>
    public void GridView_BindPage(string sqlstr, GridView GridName, bool ReaderWay, LinkButton FistPage, LinkButton PrevPage, LinkButton NextPage, LinkButton LastPage, TextBox FreePage, Button GoToPage, Label SumPage, Label FenList)
    {
        //ok，这里面通过一个条件判断所使用的数据获取方式，就是上面两个函数，
        //这一点我不知道如何改进，暂时还是采用这种参数方式吧，至于数据的分页方式，
        //GridView并不是很智能的，它主要是依靠它的DataBind函数来获取内存中缓存的数据集合，只要为它准备好数据源，那么分页
        //就会显示其所在的分页。好了，简析如下： 
        if (ReaderWay == true)
        {
            GridName.DataSource = this.Data_Reader(sqlstr);

            GridName.DataBind();
            Data_Close();

        }
        else
        {

            GridName.DataSource = this.Data_Table(sqlstr);

            GridName.DataBind();
            Data_Close();
        }

        //这一段就是业务的算法，通过一定的条件，变更按钮的状态。上面通过一个属性PageCount属性可以知道GridView中获取了几页数据。

        if (GridName.PageCount > 1)
        {//如果只有一页则不分页
            // Example: with PageCount 5 and PageIndex 0, First and Prev are disabled; with
            // PageIndex 4 (PageCount - 1), Next and Last are disabled; with indexes 1 to 3, all
            // four are enabled.
            if (GridName.PageIndex <= 0)
            {//如果在第一页，disable那两个跳转到上一页面链接
                FistPage.Enabled = false;
                PrevPage.Enabled = false;
                NextPage.Enabled = true;
                LastPage.Enabled = true;
            }
            else if (GridName.PageIndex >= GridName.PageCount - 1)
            {
                //如果在最后一页，disabled那两个跳转到下一面的按钮
                FistPage.Enabled = true;
                PrevPage.Enabled = true;
                NextPage.Enabled = false;
                LastPage.Enabled = false;
            }
            else
            {
                //否则则都显示 
                FistPage.Enabled = true;
                PrevPage.Enabled = true;
                NextPage.Enabled = true;
                LastPage.Enabled = true;
            }
        }
        else
        {
            // With zero or one page, all four navigation links and the go-to button are disabled.
            FistPage.Enabled = false;
            PrevPage.Enabled = false;
            NextPage.Enabled = false;
            LastPage.Enabled = false;
            GoToPage.Enabled = false;

        }
        //总记录数
        SumPage.Text = "共" + GetDataCount(sqlstr).ToString() + "条记录";
        // Example: PageIndex 2, PageCount 5 and PageSize 10 produce page 3/5 with 10 records per
        // page, since PageIndex is zero-based.
        FenList.Text = "页次：" + Convert.ToString(GridName.PageIndex + 1) + "/" + GridName.PageCount.ToString() + " 页 "
            + GridName.PageSize + "条记录/页　　跳转到:";
        FenList.Enabled = false;
        SumPage.Enabled = false;
        //跳转表格，表示用于跳转到某一页的框格
        FreePage.Text = Convert.ToString(GridName.PageIndex + 1);
    }
    /// <summary>
    /// 推到行数
    /// </summary>
    /// <param name="sqlstr"></param>
    /// <returns></returns>
    public int GetDataCount(string sqlstr)
    {
        // The whole query is run again and counted in memory, so the count matches exactly the
        // rows that the grid was bound to, at the cost of a second fetch.
        int lCount = Data_Table(sqlstr).Rows.Count;
        Data_Close();
        return lCount;
    }
    /// <summary>
    /// 该方法主要用于绑定SqlDataReader,注意：绑定GridView一样设置ReaderWay为true;不使用该方法!
    /// </summary>
    /// <param name="sqlstr"></param>
    /// <param name="RepeaterName"></param>
    /// <param name="ReaderWay"></param>
    public void Repeater_Bind(string sqlstr, Repeater RepeaterName, bool ReaderWay)
    {
        if (ReaderWay == true)
        {
            // Uses the same reader-or-table choice as the other binders, and the connection is
            // closed after DataBind.
            RepeaterName.DataSource = this.Data_Reader(sqlstr);

            RepeaterName.DataBind();
            Data_Close();



        }
        else
        {

            RepeaterName.DataSource = this.Data_Table(sqlstr);

            RepeaterName.DataBind();
            Data_Close();

        }
    }

    /// <summary>
    /// 该函数的作用主要用来执行SQL代码
    /// </summary>
    /// <param name="sqlstr"></param>
    public void SQL_Execute(string sqlstr)
    {
        Data_Open();
        SqlCommand cmd = new SqlCommand();
        cmd.Connection = conn;
        cmd.CommandText = sqlstr;
        // ExecuteNonQuery discards the affected-row count, so callers get no feedback beyond an
        // exception.
        cmd.ExecuteNonQuery();
        Data_Close();
    }
    /// <summary>
    /// 过滤掉一些不安全字符串
    /// </summary>
    /// <param name="str"></param>
    /// <returns></returns>
    public string FiltChar(string str)
    {
        String FiltExists = "<,>,'";
        // Splitting the comma-separated list gives the three tokens less-than, greater-than and
        // the single quote; each one is then removed wherever it occurs.
        String[] FiltCollectExists = FiltExists.Split(',');
        for (int i = 0; i < FiltCollectExists.GetLength(0); i++)
        {

            // Example: a<b>'c becomes abc. A null str throws NullReferenceException on the first
            // Replace.
            str = str.Replace(FiltCollectExists[i], "");
        }
        return str;
    }
    /// <summary>
    /// 获取操作人姓名
    /// </summary>
    /// <param name="UserID"></param>
    /// <returns></returns>
    public string GetName(string UserID)
    {
        string mystring = "select UserName from wan_Admin where UserID=@UserID";
        // The ID is stripped by FiltChar and then passed as @UserID, not joined into the SQL text.
        SqlDataReader mydb = this.Data_Reader(mystring, "@UserID", FiltChar(UserID));
        // Only the first matching row is read; with no match, a fixed not-found text is returned.
        // The connection is closed on both paths.
        if (mydb.HasRows)
        {
            mydb.Read();
            mystring = mydb[0].ToString();
            Data_Close();
        }
        else
        {
            mystring = "查无此人";
            Data_Close();
        }
        return mystring;
    }


    /// <param name="Title">标题</param>
    /// <param name="Explanation">提示信息</param>
    /// <param name="DisPlayName">设置某些槽位不显示，如果没有就写Nullstring</param>
    /// <returns></returns>
    public string ErrStr(string Title, string Explanation, string DisPlayName, bool LinkCan)
    {
        // The page-level message box embeds Title and Explanation as given, so any markup in them
        // is rendered.
        StringBuilder StrReturn = new StringBuilder();
        StrReturn.Append("<br /><br /><br /><br /><br /><br /><br /><br />");
        StrReturn.Append("<table width='50%' border='0' align='center' cellpadding='3' cellspacing='1'style='font-size:12px'class='gh'>");
        StrReturn.Append("<tr>");
        StrReturn.Append("<td height='20' bgcolor='#449AE8'style='color:#ffffff'>&nbsp;<strong>" + Title + "</strong></td>");
        StrReturn.Append("</tr>");
        StrReturn.Append("<tr>");
        StrReturn.Append("<td height='150' align='center' bgcolor='#F0F0F0'><p>" + Explanation + "<br />");
        StrReturn.Append("<br />");
        StrReturn.Append("<br />");
        StrReturn.Append("<br />");
        if (LinkCan == true)
        {
            // When LinkCan is true, the link returns to the referring page with everything from
            // its question mark onward cut off; otherwise it returns to the full referrer.
            StrReturn.Append("<a href=javascript:window.location.href=document.referrer.substring(0,document.referrer.indexOf('?'));>继续操作</a><br />");
        }
        else
        {
            StrReturn.Append("<a href='javascript:window.location.href=document.referrer';>继续操作</a><br />");
        }
        StrReturn.Append("</td>");
        StrReturn.Append("</tr>");
        StrReturn.Append("</table>");
        // The trailing script hides the element whose id is DisPlayName, so the caller has to pass
        // the id of an element that exists on the page.
        StrReturn.Append("<Script language='javascript'>document.getElementById('" + DisPlayName + "').style.display='none';</Script>");
        return StrReturn.ToString();
    }
    /// <summary>
    /// 判断是否为数字
    /// </summary>
    /// <param name="str"></param>
    /// <returns></returns>
    public bool IsNumeric(string str)
    {
        // Char.IsNumber also accepts non-ASCII digits and numeric symbols, so a true result does
        // not guarantee that int.Parse will succeed.
        if (str.Length == 0)
        {
            // Without this check, an empty string would pass the loop without any iteration and
            // count as numeric; a null str throws NullReferenceException on Length.
            return false;
        }
        for (int i = 0; i < str.Length; i++)
        {
            if (!Char.IsNumber(str, i))
            {
                return false;
            }
        }
        return true;
    }
    /// <summary>
    /// 选择ID
    /// </summary>
    /// <param name="GridName"></param>
    /// <param name="CheckName"></param>
    /// <param name="LinkName"></param>
    /// <returns></returns>
    public StringBuilder SumRecordID(GridView GridName, string CheckName, string LinkName)
    {
        StringBuilder DelRecord = new StringBuilder();
        // Builds a comma-separated ID list. Example: checked rows with arguments 3 and 7 give
        // "3,7,0"; with no rows checked, the result is just "0".
        for (int i = 0; i <= GridName.Rows.Count - 1; i++)
        {
            // Every row must contain a CheckBox named CheckName and a LinkButton named LinkName,
            // because a missing control leaves a null that throws on Checked.
            CheckBox check = (CheckBox)GridName.Rows[i].FindControl(CheckName);
            LinkButton link = (LinkButton)GridName.Rows[i].FindControl(LinkName);
            if (check.Checked == true)
            {
                DelRecord.Append(link.CommandArgument);
                DelRecord.Append(",");
            }
        }
        // The closing 0 ends the trailing comma and keeps the list from ever being empty.
        DelRecord.Append("0");
        return DelRecord;
    }
    /// <summary>
    /// 判断管理员是否有权限浏览此页面
    /// </summary>
    /// <param name="PageNo">页码，用于限制权限</param>
    /// <returns></returns>
    public bool AdminRole(int PageNo)
    {
        Data_Open();
        // Session must hold RoleID; if it is missing, ToString throws NullReferenceException.
        string Role_ID = HttpContext.Current.Session["RoleID"].ToString();
        string SQLRoleNo = "select RoleNo from wan_Role where RoleID=@RoleID";
        // The local shares the method's name, so the call needs the this prefix to reach the
        // method instead of the variable being declared.
        SqlDataReader Data_Reader = this.Data_Reader(SQLRoleNo, "@RoleID", Role_ID);
        if (Data_Reader.Read())
        {
            string RecordNo = Data_Reader[0].ToString();
            Data_Reader.Close();
            Data_Close();
            // Wrapping PageNo in commas prevents partial matches. Example: RoleNo ",1,3,12,"
            // contains ",3," but not ",2,", so page 3 is allowed and page 2 is not, and a stored
            // list must start and end with a comma.
            string _PageNo = "," + PageNo.ToString() + ",";
            if (RecordNo.IndexOf(_PageNo) >= 0)
            {

                return true;
            }
            else
            {

                return false;
            }
        }
        else
        {
            Data_Reader.Close();
            Data_Close();
            // An unknown role denies access, and the reader and connection are closed first.
            return false;
        }
    }
    /// <summary>
    /// 获取皮肤CSS路径
    /// </summary>
    /// <returns></returns>
    public string GetCssPass()
    {
        Data_Open();
        // Only the first row with IsDefault=1 is used; with no such row, the Win theme stylesheet
        // is returned.
        string sql = "select StylePath from wang_Style where IsDefault=1";
        SqlDataReader dr = this.Data_Reader(sql);
        if (dr.Read())
        {
            string reststr = "<link href='App_Themes/" + dr[0].ToString() + "/StyleSheet.css' rel='stylesheet' type='text/css' />";
            dr.Close();
            Data_Close();
            return reststr;
        }
        else
        {
            dr.Close();
            Data_Close();
            return "<link href='App_Themes/Win/StyleSheet.css' type='text/css' rel='stylesheet' />";
        }
    }
    /// <summary>
    /// 读取后台<文档标题>
    /// </summary>
    /// <returns></returns>
    public string GetTitle()
    {
        Data_Open();
        string mystring = "";
        // Reads the first wan_Company row only; if the table is empty, a fixed default title is
        // returned.
        SqlDataReader mydb = this.Data_Reader("select CompanyTitle from wan_Company");
        if (mydb.Read())
        {
            mystring = mydb[0].ToString();
            mydb.Close();
        }
        else
        {
            mystring = "无标题文档";
        }
        Data_Close();
        return mystring;
    }
    /// <summary>
    /// 返回权限名
    /// </summary>
    /// <param name="RoleID"></param>
    /// <returns></returns>
    public string GetQuanName(string RoleID)
    {
        string my_str = "";
        Data_Open();
        // RoleID is passed as a parameter; with no matching role, a fixed not-existing text is
        // returned.
        SqlDataReader mydb = this.Data_Reader("select RoleName from wan_Role where RoleID=@RoleID", "@RoleID", RoleID.ToString());
        if (mydb.Read())
        {
            my_str = mydb[0].ToString();
            mydb.Close();
        }
        else
        {
            my_str = "不存在";
        }
        Data_Close();
        return my_str;
    }
    /// <summary>
    /// 返回未审核留言数
    /// </summary>
    /// <param name="AdminID"></param>
    /// <returns></returns>
    public string GetMassageNo(string AdminID)
    {
        // Counts rows on the client by reading through them one by one; the result is the number
        // of rows with ToWho=1 and State=0, returned as a string.
        SqlDataReader mydb = this.Data_Reader("select LeaveID from wan_LeaveWord where ToWho=1 and State=0");
        int lCount = 0;
        while (mydb.Read())
        {
            lCount++;
        }
        mydb.Close();
        Data_Close();
        return lCount.ToString();
    }
    /// <summary>
    /// 公司信息
    /// </summary>
    /// <returns></returns>
    public string WriteWWW()
    {

        Data_Open();
        StringBuilder MyStr = new StringBuilder();
        // Reads only the first wan_Company row and fills a footer table with its address, post
        // code, phone and licence number.
        SqlDataReader Data_Reader = this.Data_Reader("select CompanyPhone,CompanyAddress,CompanyPost,CompanyPolice from wan_Company");
        if (Data_Reader.Read())
        {
            MyStr.Append("<table width='80%' border='0' cellspacing='0' cellpadding='0' align='right'>");
            MyStr.Append("<tr><td width='60%' align='center'><div style='line-height:18px'>");
            MyStr.Append("地址:");
            MyStr.Append(Data_Reader["CompanyAddress"].ToString());
            MyStr.Append(" 邮编:");
            MyStr.Append(Data_Reader["CompanyPost"].ToString());
            MyStr.Append(" 电话:");
            MyStr.Append(Data_Reader["CompanyPhone"].ToString());
            MyStr.Append("<br/>技术支持:<a href='http://www.lorrator.cn' target='_blank'>示例科技(http://www.lorrator.cn)</a><br/>");
            MyStr.Append("中华人民共和国增值电信业务经营许可证: <a href='http://www.miibeian.gov.cn/' target='_blank'>豫ICP备");
            MyStr.Append(Data_Reader["CompanyPolice"].ToString());
            MyStr.Append("号</a><script language='javascript' src='http://count31.51yes.com/click.aspx?id=YOUR_COUNTER_ID&logo=6'></script></div></td><td width='20%' align='center'><a href='http://www.lorrator.cn' target='_blank'><img src='http://lorrator.cn/qi.jpg' border='0'/></a></td></tr></table>");
            Data_Reader.Close();
        }
        else
        {
            // If no company row exists, a prompt to set up the site information is returned
            // instead of the footer.
            MyStr.Append("请初始化网站信息！");
        }
        Data_Close();

        return MyStr.ToString();
    }
}
