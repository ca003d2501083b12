/*
 * Exercises the admin pages for orders, phone messages, studio settlement and payments through a
 * logged-in Browser. Games, studios, orders, messages and payments are inserted straight into the
 * wan_ tables. The data helpers at the top insert a row and read its id back by a marker built
 * with Db.Unique. The page helpers find a list row, its check box, or every page of a paged list
 * by such markers. Each test then acts through form posts and postbacks and checks the result both
 * in the HTML and in the tables, through Col and Db.Scalar.
 */
using System;
using System.Text;
using System.Text.RegularExpressions;
using Site;
using Xunit;

/// Admin order pages: dd, MessageOrder, dldd, dlddshowN, newshowddN, wanPay, dlhk, Online.
public class AdminOrderTests
{
    // ---- data of our own ----
    static int Game()
    {
        var name = Db.Unique("g");
        Db.Execute("insert into wan_Game (GameName,GameRank) values (@p0,1)", name);
        // The id is read back by the game's name, so the name must not be shared by another game.
        return Convert.ToInt32(Db.Scalar("select GameID from wan_Game where GameName=@p0", name));
    }

    /// A studio (wan_Users + wan_Practice); returns its PracticeID.
    static int Studio(out string name)
    {
        name = Db.Unique("st");
        Db.Execute("insert into wan_Users (UserName,State) values (@p0,1)", name);
        // The practice row copies UserID from the user just inserted and reuses its name as
        // PracticeName, which the next line selects by.
        Db.Execute("insert into wan_Practice (UserID,PracticeName) select UserID,@p0 from wan_Users where UserName=@p0", name);
        return Convert.ToInt32(Db.Scalar("select PracticeID from wan_Practice where PracticeName=@p0", name));
    }

    /// An order of the studio, reviewed by the seeded admin when approved; QQ marks it.
    static int Order(int game, int practice, string practiceName, int shengHe, string qq = "", int state = 0, int jieSuan = 0,
        int startDays = -1, string task = "10天等级1-60", int delay = 2)
    {
        // The marker is stored in BGameID and is the only value used to read the row back, so the
        // returned BusinessID is this order's.
        var mark = Db.Unique("o");
        Db.Execute("insert into wan_Business (GameID,GameMessage,BGameID,GameTask,DelayTime,GameStart,QQ,PracticeName,PracticeID,Pay,ShengHe,State,JieSuan,UserID) " +
            "values (@p0,'描述',@p1,@p2,@p3,@p4,@p5,@p6,@p7,100,@p8,@p9,@p10,@p11)",
            game, mark, task, delay, DateTime.Now.AddDays(startDays), qq, practiceName, practice, shengHe, state, jieSuan, shengHe == 1 ? 1 : 0);
        return Convert.ToInt32(Db.Scalar("select BusinessID from wan_Business where BGameID=@p0", mark));
    }

    static int Pay(int order, string payName, decimal money, DateTime time, int state = 0, string to = "")
    {
        // BankID is always 2 here, and State 0 means unconfirmed unless state says otherwise.
        Db.Execute("insert into wan_Pay (BusinessID,BankID,PayName,Money,PayToName,PayTime,State) values (@p0,2,@p1,@p2,@p3,@p4,@p5)", order, payName, money, to, time, state);
        // Takes the highest PayID for this order and payer, so with a repeated payName for one
        // order the latest row wins.
        return Convert.ToInt32(Db.Scalar("select max(PayID) from wan_Pay where BusinessID=@p0 and PayName=@p1", order, payName));
    }

    /// <summary>
    /// Reads one column of the row whose key equals id. Tests compare the result with null to show
    /// a row is gone.
    /// </summary>
    static object Col(string table, string col, string key, int id) => Db.Scalar("select " + col + " from " + table + " where " + key + "=@p0", id);

    // ---- reading the page ----
    /// The table row (from its "<tr") that holds the marker, in HTML gathered from several pages.
    static string Row(string html, string marker)
    {
        // Splitting on "<tr" leaves each piece running from just after one row start to the next,
        // so a piece holds one row's cells. The first piece that holds the marker wins, so a
        // marker must be unique across the gathered pages.
        foreach (var tr in Regex.Split(html, "<tr")) if (tr.Contains(marker)) return tr;
        // A marker that is absent throws, so the test fails at the lookup rather than on a later
        // assert.
        throw new InvalidOperationException("no row with " + marker);
    }

    /// The form name of the check box (xuanze) in the row that holds the marker.
    static string Box(Browser b, string marker) => Regex.Match(b.Row(marker), "name=\"([^\"]*\\$xuanze)\"").Groups[1].Value;

    /// <summary>
    /// Matches a whole cell, so Cell(12) does not hit a row holding &lt;td&gt;123&lt;/td&gt;.
    /// </summary>
    static string Cell(int id) => "<td>" + id + "</td>";

    /// The raw check box of a row (checkboxname) by its value.
    static string Chk(int id) => "value='" + id + "'";


    /// Every page of the list: from the first, clicking NextPage while it is enabled.
    static string AllPages(Browser b)
    {
        var all = new StringBuilder();
        // Starting from FistPage matters: an earlier postback may have left the list on a later
        // page, and rows on the pages before it would be missed.
        b.PostBack("FistPage");
        // The 500 cap ends the loop even if the NextPage link never turns off.
        for (int i = 0; i < 500; i++)
        {
            all.Append(b.Html);
            // NextPage has an href only while a later page exists. The current page is appended
            // before this check, so the last page is included.
            if (!Regex.IsMatch(b.Html, "id=\"NextPage\"[^>]*href=")) break;
            b.PostBack("NextPage");
        }
        return all.ToString();
    }

    /// Pages on from the first until the list shows the marker.
    static void PageTo(Browser b, string marker)
    {
        b.PostBack("FistPage");
        // Stops on the first page that shows the marker, on the last page, or after 500 steps. The
        // caller then acts on whatever page is current.
        for (int i = 0; i < 500 && !b.Html.Contains(marker) && Regex.IsMatch(b.Html, "id=\"NextPage\"[^>]*href="); i++) b.PostBack("NextPage");
    }

    // ================= Admin/dd.aspx =================
    [Fact]
    public void Dd_SearchByStudioNameListsItsOrdersPaged()
    {
        int g = Game(), p = Studio(out var st);
        // Sixteen orders of one studio give 15 rows on page 1 and one on page 2, which the asserts
        // below count.
        for (int i = 0; i < 16; i++) Order(g, p, st, 0);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/dd.aspx");
        Assert.Contains("条记录", b.Text);
        b.Post("txtPracticeName", st, "btnPracticeName", "查询");
        Assert.Contains("共16条记录", b.Text);
        Assert.Contains("页次：1/2 页", b.Text);
        b.PostBack("NextPage");
        Assert.Contains("页次：2/2 页", b.Text);
        // Page 2 holds exactly the sixteenth order, so it shows a single check box.
        Assert.Single(Regex.Matches(b.Html, "name=\"checkboxname\""));
        b.PostBack("FistPage");
        Assert.Equal(15, Regex.Matches(b.Html, "name=\"checkboxname\"").Count);
        // FreePage plus GoToPage jumps straight to the typed page number.
        b.Post("FreePage", "2", "GoToPage", "GO");
        Assert.Contains("页次：2/2 页", b.Text);
        b.Post("FreePage", "", "GoToPage", "GO"); // an empty box: the first page
        Assert.Contains("页次：1/2 页", b.Text);
    }

    [Fact]
    public void Dd_SearchByOrderNumberAndShowOneOrder()
    {
        int g = Game(), p = Studio(out var st);
        int a = Order(g, p, st, 0), c = Order(g, p, st, 0);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/dd.aspx");
        b.Post("txtBusinessID", a.ToString(), "btnBusinessID", "查询");
        Assert.Contains("共1条记录", b.Text);
        Assert.Contains(Chk(a), b.Html);
        // Angle brackets are placed in the message so the detail view has to encode them.
        Db.Execute("update wan_Business set GameMessage='<<急单>> 周末前完成' where BusinessID=@p0", c);
        b.Get("Admin/dd.aspx?id=" + c);
        Assert.Contains("订单详细信息", b.Text);
        Assert.Contains("10天等级1-60", b.Text);
        Assert.Contains(st, b.Text);
        Assert.Contains("&lt;&lt;急单&gt;&gt; 周末前完成", b.Html); // what the customer typed is shown as text
    }

    [Fact]
    public void Dd_EmptySearchKeepsTheListAndABadIdShowsNothing()
    {
        var b = new Browser().LoginAdmin();
        b.Get("Admin/dd.aspx");
        // The total before searching is kept, and an empty search must show the same figure.
        var sum = Regex.Match(b.Text, "共\\d+条记录").Value;
        b.Post("txtBusinessID", "", "btnBusinessID", "查询");
        Assert.Contains(sum, b.Text);
        b.Post("txtBusinessID", "12号", "btnBusinessID", "查询"); // no order has a number that is not a number
        Assert.Contains("共0条记录", b.Text);
        // A non-numeric id shows neither the detail block nor any list rows.
        b.Get("Admin/dd.aspx?id=abc");
        Assert.DoesNotContain("订单详细信息", b.Text);
        Assert.DoesNotContain("name=\"checkboxname\"", b.Html);
    }

    [Fact]
    public void Dd_ApproveAndWithdrawSelectedOrders_ApprovedShowOnTheFront()
    {
        int g = Game(), p = Studio(out var st);
        var qq = Db.Unique("q");
        // Both orders share one QQ, so the public search by that QQ counts only these two orders.
        int a = Order(g, p, st, 0, qq), c = Order(g, p, st, 0, qq);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/dd.aspx");
        // The two ids go as one comma-joined value, which is how ASP.NET presents several checked
        // boxes of one name.
        b.Post("checkboxname", a + "," + c, "btnUp", "审核通过");
        Assert.Contains("数据更新成功", b.Html);
        Assert.Equal(1, Convert.ToInt32(Col("wan_Business", "ShengHe", "BusinessID", a)));
        Assert.Equal(1, Convert.ToInt32(Col("wan_Business", "ShengHe", "BusinessID", c)));
        // Approval sets UserID to 1, the same value the Order helper stores for an approved order.
        Assert.Equal(1, Convert.ToInt32(Col("wan_Business", "UserID", "BusinessID", a)));
        b.Post("checkboxname", c.ToString(), "btnDown", "取消审核");
        Assert.Equal(0, Convert.ToInt32(Col("wan_Business", "ShengHe", "BusinessID", c)));
        var front = new Browser();
        // After c is withdrawn only a is approved, so the public search must find exactly one
        // record.
        front.Get("GameSearch.aspx?QQ=" + qq);
        Assert.Contains("共1条记录", front.Text);
    }

    [Fact]
    public void Dd_DeleteOneAndSelectedOrders()
    {
        int g = Game(), p = Studio(out var st);
        int a = Order(g, p, st, 0), c = Order(g, p, st, 0), d = Order(g, p, st, 0);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/dd.aspx");
        // Searching by studio name puts this studio's orders on the page, so their rows can be
        // targeted.
        b.Post("txtPracticeName", st, "btnPracticeName", "查询");
        // The delete control is taken from the row that holds a's check box value.
        b.PostBack(b.Target(Chk(a), "deleteBtn"));
        Assert.Contains("数据删除成功", b.Html);
        Assert.Null(Col("wan_Business", "BusinessID", "BusinessID", a));
        b.Post("checkboxname", c + "," + d, "btnDelete", "删除");
        Assert.Null(Col("wan_Business", "BusinessID", "BusinessID", c));
        Assert.Null(Col("wan_Business", "BusinessID", "BusinessID", d));
        Assert.DoesNotContain(Chk(c), b.Html);
    }

    // ================= permissions and login =================
    [Fact]
    public void PagesRefuseAnAdminWithoutTheirPermissionAndAVisitorWithoutLogin()
    {
        var name = Db.Unique("lim");
        // The group's RoleNo holds only 1000, which none of the five order pages below accepts.
        Db.Execute("insert into wan_Role (RoleName,RoleNo) values (@p0,',1000,')", name);
        var hash = Db.Hash("pw");
        Db.Execute("insert into wan_Admin (UserName,Password,RoleID) select @p0,@p1,RoleID from wan_Role where RoleName=@p0", name, hash);
        var b = new Browser().LoginAdmin(name, "pw");
        foreach (var page in new[] { "dd", "MessageOrder", "dldd", "wanPay", "dlhk" })
        {
            b.Get("Admin/" + page + ".aspx");
            Assert.EndsWith("/Admin/Error.aspx", b.Url.AbsolutePath);
        }
        var visitor = new Browser();
        // newshowddN joins the list for visitors. Each page must answer with the script that sends
        // the top window to Login.aspx and must show no record count.
        foreach (var page in new[] { "dd", "MessageOrder", "dldd", "wanPay", "dlhk", "newshowddN" })
        {
            visitor.Get("Admin/" + page + ".aspx");
            Assert.Contains("top.location='Login.aspx'", visitor.Html);
            Assert.DoesNotContain("条记录", visitor.Text);
        }
    }

    // ================= Admin/MessageOrder.aspx =================
    static int Message(int game, string line)
    {
        // QQ, phone and order text are fixed; MessageLine is the marker that finds the message
        // again.
        Db.Execute("insert into wan_Message (MessageLine,GameID,MessageQQ,MessagePhone,MessageOrder) values (@p0,@p1,'12345','0371-1','升到60级')", line, game);
        return Convert.ToInt32(Db.Scalar("select MessageID from wan_Message where MessageLine=@p0", line));
    }

    [Fact]
    public void MessageOrder_ListsPagedAndShowsOne()
    {
        int g = Game();
        string l1 = Db.Unique("m"), l2 = Db.Unique("m");
        int m1 = Message(g, l1), m2 = Message(g, l2);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/MessageOrder.aspx");
        Assert.Matches("共\\d+条记录", b.Text);
        // The new messages may land on any page, so all pages are gathered before looking for
        // them.
        var all = AllPages(b);
        Assert.Contains(l1, all);
        Assert.Contains(l2, all);
        b.Get("Admin/MessageOrder.aspx?id=" + m1);
        Assert.Contains("拍单详细信息", b.Text);
        Assert.Contains("升到60级", b.Text);
        Assert.Contains(l1, Regex.Match(b.Html, "id=\"labMessageLine\">[^<]*").Value);
        // The leading x makes the id non-numeric, so no detail is shown.
        b.Get("Admin/MessageOrder.aspx?id=x" + m2);
        Assert.DoesNotContain("拍单详细信息", b.Text);
    }

    [Fact]
    public void MessageOrder_DeleteOneAndSelected()
    {
        int g = Game();
        int m1 = Message(g, Db.Unique("m")), m2 = Message(g, Db.Unique("m")), m3 = Message(g, Db.Unique("m"));
        var b = new Browser().LoginAdmin();
        b.Get("Admin/MessageOrder.aspx");
        // PageTo brings m1's row onto the current page so its delete control can be found.
        PageTo(b, Chk(m1));
        b.PostBack(b.Target(Chk(m1), "deleteBtn"));
        Assert.Contains("数据删除成功", b.Html);
        Assert.Null(Col("wan_Message", "MessageID", "MessageID", m1));
        // m2 and m3 are deleted by posting their ids directly, which does not need their rows to
        // be on the current page.
        b.Post("checkboxname", m2 + "," + m3, "btnDelete", "删除");
        Assert.Null(Col("wan_Message", "MessageID", "MessageID", m2));
        Assert.Null(Col("wan_Message", "MessageID", "MessageID", m3));
    }

    // ================= Admin/dldd.aspx =================
    [Fact]
    public void Dldd_ListsApprovedOrdersWithProgressAndSettlement()
    {
        int g = Game(), p = Studio(out var st);
        int e = Order(g, p, st, 0);
        // e is unapproved and must not appear. a started yesterday, o started 20 days ago, c is
        // finished and settled, and d starts in 3 days.
        int a = Order(g, p, st, 1), o = Order(g, p, st, 1, startDays: -20), c = Order(g, p, st, 1, state: 1, jieSuan: 1), d = Order(g, p, st, 1, startDays: 3);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/dldd.aspx");
        Assert.Contains("担保单管理首页", b.Text);
        Assert.Contains("代练中", b.Row(Cell(a)));
        Assert.Contains(">未结算<", b.Row(Cell(a)));
        // Only an unsettled row is expected to carry this onclick calling GetID and show.
        Assert.Contains("onclick=GetID(this.id),show()", b.Row(Cell(a)));
        Assert.Contains("超时未完成", b.Row(Cell(o)));
        Assert.Contains("已完成", b.Row(Cell(c)));
        Assert.Contains("已结算", b.Row(Cell(c)));
        Assert.Contains("已受理", b.Row(Cell(d)));
        Assert.DoesNotContain(Cell(e), b.Html);
    }

    [Fact]
    public void Dldd_FiltersSettledUnsettledFinishedAndInProgress()
    {
        int g = Game(), p = Studio(out var st);
        int a = Order(g, p, st, 1), c = Order(g, p, st, 1, state: 1, jieSuan: 1);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/dldd.aspx");
        // Each entry is button|heading|order that must show. The other order must not appear on
        // any page of that filter.
        foreach (var f in new[] { "JieSuanYes|已结算担保单|c", "JieSuanNo|未结算担保单|a", "WanChengYes|已完成担保单|c", "WanChengZhong|未完成担保单|a" })
        {
            var x = f.Split('|');
            b.PostBack(x[0]);
            Assert.Contains(x[1], b.Text);
            var all = AllPages(b);
            Assert.Contains(Cell(x[2] == "a" ? a : c), all);
            Assert.DoesNotContain(Cell(x[2] == "a" ? c : a), all);
        }
    }

    [Fact]
    public void Dldd_SearchByStudioIdNameOrOrderNumber()
    {
        int g = Game(), p = Studio(out var st);
        // Two approved orders and one unapproved. Searching by studio id (XChoose 1) or by name
        // (2) finds 2, so the unapproved order is left out; searching by order number (3) finds 1.
        int a = Order(g, p, st, 1); Order(g, p, st, 1); Order(g, p, st, 0);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/dldd.aspx");
        b.Post("XChoose", "1", "GuanJianZi", p.ToString(), "ChaXun", "查询");
        Assert.Contains("共2条记录", b.Text);
        b.Post("XChoose", "2", "GuanJianZi", st, "ChaXun", "查询");
        Assert.Contains("共2条记录", b.Text);
        b.Post("XChoose", "3", "GuanJianZi", a.ToString(), "ChaXun", "查询");
        Assert.Contains("共1条记录", b.Text);
        Assert.Contains(Cell(a), b.Html);
        b.Post("XChoose", "1", "GuanJianZi", "abc", "ChaXun", "查询");
        Assert.Contains("共0条记录", b.Text);
        // With no records the batch delete button is rendered disabled.
        Assert.Contains("disabled", Regex.Match(b.Html, "<input[^>]*id=\"BatchDele\"[^>]*>").Value);
    }

    [Fact]
    public void Dldd_ViewOpensTheOrder()
    {
        int g = Game(), p = Studio(out var st);
        int a = Order(g, p, st, 1);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/dldd.aspx");
        b.Post("XChoose", "1", "GuanJianZi", p.ToString(), "ChaXun", "查询"); // just this studio's orders
        // KanZiLiao in a's row moves to the detail page for that BusinessID.
        b.PostBack(b.Target(Cell(a), "KanZiLiao"));
        Assert.EndsWith("/Admin/dlddshowN.aspx?BusinessID=" + a, b.Url.PathAndQuery);
        Assert.Contains("担保单详细信息", b.Text);
        Assert.Contains(st, b.Text);
    }

    [Fact]
    public void Dldd_DeleteOneAndSelected()
    {
        int g = Game(), p = Studio(out var st);
        int a = Order(g, p, st, 1), c = Order(g, p, st, 1), d = Order(g, p, st, 1), keep = Order(g, p, st, 1);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/dldd.aspx");
        b.Post("XChoose", "1", "GuanJianZi", p.ToString(), "ChaXun", "查询"); // just this studio's orders
        b.PostBack(b.Target(Cell(a), "Delet"));
        Assert.Null(Col("wan_Business", "BusinessID", "BusinessID", a));
        Assert.DoesNotContain(Cell(a), b.Html);
        // Each checked box is posted as "on" under the name Box reads from its row. The keep order
        // is not posted and must survive.
        b.Post(Box(b, Cell(c)), "on", Box(b, Cell(d)), "on", "BatchDele", "删除");
        Assert.Null(Col("wan_Business", "BusinessID", "BusinessID", c));
        Assert.Null(Col("wan_Business", "BusinessID", "BusinessID", d));
        Assert.NotNull(Col("wan_Business", "BusinessID", "BusinessID", keep));
    }

    [Fact]
    public void Dldd_MarkSelectedFinishedThenInProgress()
    {
        int g = Game(), p = Studio(out var st);
        int a = Order(g, p, st, 1), c = Order(g, p, st, 1), keep = Order(g, p, st, 1);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/dldd.aspx");
        b.Post("XChoose", "1", "GuanJianZi", p.ToString(), "ChaXun", "查询"); // just this studio's orders
        // BatchOver sets State to 1 only for the checked orders; keep stays 0.
        b.Post(Box(b, Cell(a)), "on", Box(b, Cell(c)), "on", "BatchOver", "设为已完成");
        Assert.Equal(1, Convert.ToInt32(Col("wan_Business", "State", "BusinessID", a)));
        Assert.Equal(1, Convert.ToInt32(Col("wan_Business", "State", "BusinessID", c)));
        Assert.Equal(0, Convert.ToInt32(Col("wan_Business", "State", "BusinessID", keep)));
        Assert.Contains("已完成", b.Row(Cell(a)));
        // BatchIng sets only a back to 0, and c keeps 1.
        b.Post(Box(b, Cell(a)), "on", "BatchIng", "设为代练中");
        Assert.Equal(0, Convert.ToInt32(Col("wan_Business", "State", "BusinessID", a)));
        Assert.Equal(1, Convert.ToInt32(Col("wan_Business", "State", "BusinessID", c)));
    }

    [Fact]
    public void Dldd_SettleAnOrderPaysTheStudio()
    {
        int g = Game(), p = Studio(out var st);
        int a = Order(g, p, st, 1), c = Order(g, p, st, 1);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/dldd.aspx");
        // The date box starts at today's date.
        Assert.Equal(DateTime.Today.ToString("yyyy-MM-dd"), b.Form()["RiQi"]);
        b.Post("XChoose", "1", "GuanJianZi", p.ToString(), "ChaXun", "查询"); // just this studio's orders
        // DDID names the order to settle. FangShi is posted as the option value whose text is the
        // bank, and the stored BankID is expected to be 3 for it.
        b.Post("DDID", a.ToString(), "FangShi", b.Option("FangShi", "中国建设银行"), "JinE", "123.45", "RiQi", "2024-01-02", "jisuandingdan", "结算");
        Assert.Equal(1, Convert.ToInt32(Col("wan_Business", "JieSuan", "BusinessID", a)));
        Assert.Equal(0, Convert.ToInt32(Col("wan_Business", "JieSuan", "BusinessID", c)));
        var pay = Db.Table("select BankID,PayName,Money,PayToName,PayTime from wan_Pay where BusinessID=@p0", a).Rows;
        Assert.Single(pay);
        Assert.Equal(3, Convert.ToInt32(pay[0]["BankID"]));
        // The payer is the logged-in admin, the payee the studio's name, and PayTime the posted
        // day.
        Assert.Equal("admin", pay[0]["PayName"]);
        Assert.Equal(123.45m, Convert.ToDecimal(pay[0]["Money"]));
        Assert.Equal(st, pay[0]["PayToName"]);
        Assert.Equal(new DateTime(2024, 1, 2), Convert.ToDateTime(pay[0]["PayTime"]));
        Assert.Contains("已结算", b.Row(Cell(a)));
        // An amount that is no number stores no payment, and the order stays unsettled.
        Assert.ThrowsAny<Exception>(() => b.Post("DDID", c.ToString(), "JinE", "十元", "jisuandingdan", "结算"));
        Assert.Equal(0, Convert.ToInt32(Col("wan_Business", "JieSuan", "BusinessID", c)));
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wan_Pay where BusinessID=@p0", c)));
    }

    // ================= Admin/dlddshowN.aspx =================
    [Fact]
    public void DlddShowN_ShowsTimeLeftOrOverProgressAndSettlement()
    {
        int g = Game(), p = Studio(out var st);
        // o started 20 days ago and is settled. The expected 8 days over equals 20 days minus the
        // 10 task days and the 2 delay days of the defaults.
        int a = Order(g, p, st, 1), o = Order(g, p, st, 1, startDays: -20, jieSuan: 1);
        var b = new Browser().LoginAdmin();
        Db.Execute("update wan_Business set GameMessage='<<急单>>' where BusinessID=@p0", a);
        b.Get("Admin/dlddshowN.aspx?BusinessID=" + a);
        Assert.Contains("&lt;&lt;急单&gt;&gt;", b.Html);
        Assert.Contains("剩余10天", b.Text);
        Assert.Contains("代练中", b.Text);
        Assert.Contains("未结算", b.Text);
        // The detail shows the reviewing admin's name.
        Assert.Contains("admin", b.Text);
        b.Get("Admin/dlddshowN.aspx?BusinessID=" + o);
        Assert.Contains("超时8天", b.Text);
        Assert.Contains("超时未完成", b.Text);
        Assert.Contains("已结算", b.Text);
        // A non-numeric BusinessID shows none of the order's fields.
        b.Get("Admin/dlddshowN.aspx?BusinessID=x" + a);
        Assert.DoesNotContain("游戏名称", b.Text);
    }

    // ================= Admin/newshowddN.aspx =================
    [Fact]
    public void NewShowDdN_ListsOneStudiosApprovedOrders()
    {
        int g = Game(), p = Studio(out var st), q = Studio(out var other);
        // Only p's approved orders a and c count: e is unapproved and x belongs to the other
        // studio.
        int a = Order(g, p, st, 1), c = Order(g, p, st, 1), e = Order(g, p, st, 0), x = Order(g, q, other, 1);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/newshowddN.aspx?PracticeID=" + p);
        Assert.Contains("共2条记录", b.Text);
        Assert.Contains("代练中", b.Row(Cell(a)));
        Assert.Contains(Cell(c), b.Html);
        Assert.DoesNotContain(Cell(e), b.Html);
        Assert.DoesNotContain(Cell(x), b.Html);
        // A non-numeric PracticeID lists nothing.
        b.Get("Admin/newshowddN.aspx?PracticeID=abc");
        Assert.Contains("共0条记录", b.Text);
    }

    [Fact]
    public void NewShowDdN_SearchAndView()
    {
        int g = Game(), p = Studio(out var st), q = Studio(out var other);
        int a = Order(g, p, st, 1), x = Order(g, q, other, 1); Order(g, q, other, 1);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/newshowddN.aspx?PracticeID=" + p);
        // A search from p's page is not limited to p: by q's id it finds q's two orders.
        b.Post("XChoose", "1", "GuanJianZi", q.ToString(), "ChaXun", "查询");
        Assert.Contains("共2条记录", b.Text);
        b.Post("XChoose", "2", "GuanJianZi", other, "ChaXun", "查询");
        Assert.Contains("共2条记录", b.Text);
        b.Post("XChoose", "3", "GuanJianZi", x.ToString(), "ChaXun", "查询");
        Assert.Contains("共1条记录", b.Text);
        b.PostBack(b.Target(Cell(x), "KanZiLiao"));
        Assert.EndsWith("/Admin/dlddshowN.aspx?BusinessID=" + x, b.Url.PathAndQuery);
        Assert.Contains(other, b.Text);
    }

    [Fact]
    public void NewShowDdN_DeleteAndMarkState()
    {
        int g = Game(), p = Studio(out var st);
        int a = Order(g, p, st, 1), c = Order(g, p, st, 1), d = Order(g, p, st, 1), e = Order(g, p, st, 1);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/newshowddN.aspx?PracticeID=" + p);
        b.PostBack(b.Target(Cell(a), "Delet"));
        Assert.Null(Col("wan_Business", "BusinessID", "BusinessID", a));
        // Deleting a leaves three of this studio's approved orders listed.
        Assert.Contains("共3条记录", b.Text);
        b.Post(Box(b, Cell(c)), "on", "BatchDele", "删除");
        Assert.Null(Col("wan_Business", "BusinessID", "BusinessID", c));
        b.Post(Box(b, Cell(d)), "on", "BatchOver", "设为已完成");
        Assert.Equal(1, Convert.ToInt32(Col("wan_Business", "State", "BusinessID", d)));
        Assert.Equal(0, Convert.ToInt32(Col("wan_Business", "State", "BusinessID", e)));
        b.Post(Box(b, Cell(d)), "on", "BatchIng", "设为代练中");
        Assert.Equal(0, Convert.ToInt32(Col("wan_Business", "State", "BusinessID", d)));
    }

    [Fact]
    public void NewShowDdN_SettleAnOrderPaysTheStudio()
    {
        int g = Game(), p = Studio(out var st);
        int a = Order(g, p, st, 1);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/newshowddN.aspx?PracticeID=" + p);
        // 招商银行 is expected to store BankID 5, and 66.60 comes back as 66.6m.
        b.Post("DDID", a.ToString(), "FangShi", b.Option("FangShi", "招商银行"), "JinE", "66.60", "RiQi", "2024-02-03", "jisuandingdan", "结算");
        Assert.Equal(1, Convert.ToInt32(Col("wan_Business", "JieSuan", "BusinessID", a)));
        var pay = Db.Table("select BankID,Money,PayToName,PayTime from wan_Pay where BusinessID=@p0", a).Rows;
        Assert.Single(pay);
        Assert.Equal(5, Convert.ToInt32(pay[0]["BankID"]));
        Assert.Equal(66.6m, Convert.ToDecimal(pay[0]["Money"]));
        Assert.Equal(st, pay[0]["PayToName"]);
        Assert.Contains("已结算", b.Row(Cell(a)));
        int c = Order(g, p, st, 1); // an amount that is no number stores no payment, and the order stays unsettled
        Assert.ThrowsAny<Exception>(() => b.Post("DDID", c.ToString(), "JinE", "十元", "jisuandingdan", "结算"));
        Assert.Equal(0, Convert.ToInt32(Col("wan_Business", "JieSuan", "BusinessID", c)));
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wan_Pay where BusinessID=@p0", c)));
    }

    // ================= Admin/wanPay.aspx =================
    static string PayCell(string payName) => "<td>" + payName + "</td>";

    [Fact]
    public void WanPay_ListsPaymentsPagedWithOrderProgress()
    {
        int g = Game(), p = Studio(out var st);
        // a is finished and d starts in 3 days, so their payment rows show different progress.
        int a = Order(g, p, st, 1, state: 1), d = Order(g, p, st, 1, startDays: 3);
        string n1 = Db.Unique("pa"), n2 = Db.Unique("pa");
        // n2's payment is confirmed (state 1) and n1's is not.
        Pay(a, n1, 10m, DateTime.Today); Pay(d, n2, 20m, DateTime.Today, state: 1);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/wanPay.aspx");
        Assert.Matches("共\\d+条记录", b.Text);
        var all = AllPages(b);
        Assert.Contains("已完成", Row(all, PayCell(n1)));
        Assert.Contains("未确认", Row(all, PayCell(n1)));
        Assert.Contains("<td>10.00</td>", Row(all, PayCell(n1)));
        // Pay stores BankID 2, which the list must show as this bank's name.
        Assert.Contains("中国农业银行", Row(all, PayCell(n1)));
        Assert.Contains("已受理", Row(all, PayCell(n2)));
        Assert.Contains("已确认", Row(all, PayCell(n2)));
    }

    [Fact]
    public void WanPay_ShowsAnOrdersDetails()
    {
        int g = Game(), p = Studio(out var st);
        int a = Order(g, p, st, 1, task: "7天等级1-50");
        Db.Execute("update wan_Business set GameMessage='<<急单>>' where BusinessID=@p0", a);
        var b = new Browser().LoginAdmin();
        // With id set to an order number the page shows that order's details; without it, none.
        b.Get("Admin/wanPay.aspx?id=" + a);
        Assert.Contains("&lt;&lt;急单&gt;&gt;", b.Html);
        Assert.Contains("订单详细信息", b.Text);
        Assert.Contains("7天等级1-50", b.Text);
        Assert.Contains(st, b.Text);
        b.Get("Admin/wanPay.aspx");
        Assert.DoesNotContain("订单详细信息", b.Text);
    }

    [Fact]
    public void WanPay_FiltersByOrderNumberAndByDay()
    {
        int g = Game(), p = Studio(out var st);
        int a = Order(g, p, st, 1), c = Order(g, p, st, 1);
        // A random day between 1990 and 2014 keeps other payments off it, so the day filter finds
        // just n1 and n3. Times of 9:00 and 20:00 check that the whole day counts.
        var day = new DateTime(1990, 1, 1).AddDays(new Random().Next(0, 9000));
        string n1 = Db.Unique("pa"), n2 = Db.Unique("pa"), n3 = Db.Unique("pa");
        Pay(a, n1, 1m, day.AddHours(9)); Pay(a, n2, 2m, DateTime.Today); Pay(c, n3, 3m, day.AddHours(20));
        var b = new Browser().LoginAdmin();
        b.Get("Admin/wanPay.aspx");
        b.Post("txtBusinessID", a.ToString(), "btnBusinessID", "查询");
        Assert.Contains("共2条记录", b.Text);
        Assert.Contains(PayCell(n1), b.Html);
        Assert.Contains(PayCell(n2), b.Html);
        // The day is posted in datex1$hidd, the field the page reads for the date.
        b.Post("datex1$hidd", day.ToString("yyyy-MM-dd"), "btnPayTime", "查询");
        Assert.Contains("共2条记录", b.Text);
        Assert.Contains(PayCell(n1), b.Html);
        Assert.Contains(PayCell(n3), b.Html);
        b.Post("txtBusinessID", "12号", "btnBusinessID", "查询");
        Assert.Contains("共0条记录", b.Text);
    }

    [Fact]
    public void WanPay_FiltersUnfinishedOrdersAndUnconfirmedPayments()
    {
        int g = Game(), p = Studio(out var st);
        int a = Order(g, p, st, 1), c = Order(g, p, st, 1, state: 1);
        string n1 = Db.Unique("pa"), n2 = Db.Unique("pa"), n3 = Db.Unique("pa");
        Pay(a, n1, 1m, DateTime.Today); Pay(c, n2, 2m, DateTime.Today); Pay(c, n3, 3m, DateTime.Today, state: 1);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/wanPay.aspx");
        // btnNoOrder lists payments of orders not yet finished: n1 of a (State 0) shows, while n2
        // of the finished c does not.
        b.PostBack("btnNoOrder");
        var all = AllPages(b);
        Assert.Contains(PayCell(n1), all);
        Assert.DoesNotContain(PayCell(n2), all);
        // btnOrder lists unconfirmed payments: n1 and n2 have State 0 and show, while the
        // confirmed n3 does not.
        b.PostBack("btnOrder");
        all = AllPages(b);
        Assert.Contains(PayCell(n1), all);
        Assert.Contains(PayCell(n2), all);
        Assert.DoesNotContain(PayCell(n3), all);
    }

    [Fact]
    public void WanPay_ConfirmAndUnconfirmAPayment()
    {
        int g = Game(), p = Studio(out var st);
        int a = Order(g, p, st, 1);
        string n1 = Db.Unique("pa"), n2 = Db.Unique("pa");
        int p1 = Pay(a, n1, 1m, DateTime.Today), p2 = Pay(a, n2, 2m, DateTime.Today);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/wanPay.aspx");
        b.Post("txtBusinessID", a.ToString(), "btnBusinessID", "查询");
        // payBack switches the payment's State, 0 to 1 here and back to 0 below, and leaves p2 as
        // it was.
        b.PostBack(b.Target(PayCell(n1), "payBack"));
        Assert.Equal(1, Convert.ToInt32(Col("wan_Pay", "State", "PayID", p1)));
        Assert.Equal(0, Convert.ToInt32(Col("wan_Pay", "State", "PayID", p2)));
        // Searching again redraws the list so n1's row shows the new state.
        b.Post("txtBusinessID", a.ToString(), "btnBusinessID", "查询");
        Assert.Contains("已确认", b.Row(PayCell(n1)));
        b.PostBack(b.Target(PayCell(n1), "payBack"));
        Assert.Equal(0, Convert.ToInt32(Col("wan_Pay", "State", "PayID", p1)));
    }

    [Fact]
    public void WanPay_DeleteAnOrdersPaymentsOneOrSelected()
    {
        int g = Game(), p = Studio(out var st);
        int a = Order(g, p, st, 1), c = Order(g, p, st, 1), d = Order(g, p, st, 1);
        string n1 = Db.Unique("pa");
        Pay(a, n1, 1m, DateTime.Today); Pay(a, Db.Unique("pa"), 2m, DateTime.Today); Pay(c, Db.Unique("pa"), 3m, DateTime.Today); Pay(d, Db.Unique("pa"), 4m, DateTime.Today);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/wanPay.aspx");
        b.Post("txtBusinessID", a.ToString(), "btnBusinessID", "查询");
        // The row's delete removes every payment of that order, not just n1: a's count drops from
        // 2 to 0 while c keeps its one.
        b.PostBack(b.Target(PayCell(n1), "deleteBtn"));
        Assert.Contains("数据删除成功", b.Html);
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wan_Pay where BusinessID=@p0", a)));
        Assert.Equal(1, Convert.ToInt32(Db.Scalar("select count(*) from wan_Pay where BusinessID=@p0", c)));
        // checkboxname carries order ids, and all payments of c and d are deleted.
        b.Post("checkboxname", c + "," + d, "btnDelete", "删除");
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wan_Pay where BusinessID in (@p0,@p1)", c, d)));
    }

    [Fact]
    public void WanPay_AddAPaymentRecordAndAnEmptyFieldIsIgnored()
    {
        int g = Game(), p = Studio(out var st);
        int a = Order(g, p, st, 1);
        string n1 = Db.Unique("pa"), n2 = Db.Unique("pa"), n3 = Db.Unique("pa"), bank = Db.Unique("银行");
        // BankID 90 is used only by this test and is cleared in finally, together with its
        // payments.
        Db.Execute("insert into wan_Bank (BankID,BankName) values (90,@p0)", bank); // ids need not run on from the list's order
        try
        {
            var b = new Browser().LoginAdmin();
            b.Get("Admin/wanPay.aspx");
            // The payment date box starts at today's date.
            Assert.Equal(DateTime.Today.ToString("yyyy-MM-dd"), b.Form()["txtPayTime"]);
            b.Post("txtBusiness", a.ToString(), "ddlBank", b.Option("ddlBank", "中国建设银行"), "txtPayName", n1, "txtMoney", "88.50", "txtPayTime", "2024-03-05", "Button4", "添加");
            Assert.Contains("代练吧汇款信息添加成功", b.Html);
            var pay = Db.Table("select BusinessID,BankID,Money,PayTime,State from wan_Pay where PayName=@p0", n1).Rows;
            Assert.Single(pay);
            Assert.Equal(a, Convert.ToInt32(pay[0]["BusinessID"]));
            Assert.Equal(3, Convert.ToInt32(pay[0]["BankID"]));
            Assert.Equal(88.5m, Convert.ToDecimal(pay[0]["Money"]));
            Assert.Equal(new DateTime(2024, 3, 5), Convert.ToDateTime(pay[0]["PayTime"]));
            // A payment with the added bank stores its id 90.
            b.Post("txtBusiness", a.ToString(), "ddlBank", b.Option("ddlBank", bank), "txtPayName", n3, "txtMoney", "9", "txtPayTime", "2024-03-06", "Button4", "添加");
            Assert.Equal(90, Convert.ToInt32(Db.Scalar("select BankID from wan_Pay where PayName=@p0", n3)));
            var all = AllPages(b); // the list then shows each payment once, with its bank
            Assert.Single(Regex.Matches(all, Regex.Escape(PayCell(n1))));
            Assert.Contains("中国建设银行", Row(all, PayCell(n1)));
            Assert.Contains(bank, Row(all, PayCell(n3)));
            // With the money empty nothing is stored under n2.
            b.Post("txtBusiness", a.ToString(), "txtPayName", n2, "txtMoney", "", "Button4", "添加");
            Assert.Null(Db.Scalar("select PayID from wan_Pay where PayName=@p0", n2));
        }
        finally { Db.Execute("delete from wan_Pay where BankID=90"); Db.Execute("delete from wan_Bank where BankID=90"); }
    }

    // ================= Admin/Online.aspx =================
    [Fact]
    public void WanPayLeadsToTheOnlinePaymentRecords()
    {
        string n1 = Db.Unique("on"), n2 = Db.Unique("on");
        // One paid (OnlineState 1) and one unpaid (0) online record, marked by their payer names.
        Db.Execute("insert into wan_Online (BusinessID,PayName,Money,OnlineState,OnlinePayID) values (7,@p0,12.5,1,1),(8,@p1,3,0,1)", n1, n2);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/wanPay.aspx");
        // btnOnline moves from wanPay to Online.aspx.
        b.PostBack("btnOnline");
        Assert.EndsWith("/Admin/Online.aspx", b.Url.AbsolutePath);
        // 12.5 is shown with two decimals.
        Assert.Contains("12.50", b.Row(n1));
        Assert.Contains("已支付", b.Row(n1));
        Assert.Contains("未支付", b.Row(n2));
    }

    // ================= Admin/dlhk.aspx =================
    [Fact]
    public void Dlhk_ListsAndSearchesPaymentsToStudios()
    {
        int g = Game(), p = Studio(out var st);
        int a = Order(g, p, st, 1), c = Order(g, p, st, 1);
        string n1 = Db.Unique("pa"), n2 = Db.Unique("pa");
        var when = new DateTime(2090, 1, 1).AddSeconds(new Random().Next()); // the list sorts by PayTime alone: no ties
        // Both payments go to the studio's name in PayToName, with n2 one second earlier than n1.
        Pay(a, n1, 5m, when, to: st); Pay(c, n2, 6m, when.AddSeconds(-1), to: st);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/dlhk.aspx");
        Assert.Contains(st, Row(AllPages(b), PayCell(n1)));
        // XChoose 1 searches by studio id, 2 by studio name and 3 by order number. The first two
        // find both payments, and c's number finds only n2.
        b.Post("XChoose", "1", "GuanJianZi", p.ToString(), "ChaXun", "查询");
        Assert.Contains("共2条记录", b.Text);
        b.Post("XChoose", "2", "GuanJianZi", st, "ChaXun", "查询");
        Assert.Contains("共2条记录", b.Text);
        b.Post("XChoose", "3", "GuanJianZi", c.ToString(), "ChaXun", "查询");
        Assert.Contains("共1条记录", b.Text);
        Assert.Contains(PayCell(n2), b.Html);
        // A non-numeric order number finds nothing.
        b.Post("XChoose", "3", "GuanJianZi", "abc", "ChaXun", "查询");
        Assert.Contains("共0条记录", b.Text);
    }

    [Fact]
    public void Dlhk_DeleteOneAndSelected()
    {
        int g = Game(), p = Studio(out var st);
        int a = Order(g, p, st, 1);
        string n1 = Db.Unique("pa"), n2 = Db.Unique("pa"), n3 = Db.Unique("pa");
        int p1 = Pay(a, n1, 1m, DateTime.Today), p2 = Pay(a, n2, 2m, DateTime.Today), p3 = Pay(a, n3, 3m, DateTime.Today);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/dlhk.aspx");
        // Narrowing to order a shows its three payments.
        b.Post("XChoose", "3", "GuanJianZi", a.ToString(), "ChaXun", "查询");
        b.PostBack(b.Target(PayCell(n1), "Delet"));
        Assert.Null(Col("wan_Pay", "PayID", "PayID", p1));
        // Deleting n1's row leaves two of a's payments listed.
        Assert.Contains("共2条记录", b.Text);
        // The remaining two are deleted by checking their rows' boxes.
        b.Post(Box(b, PayCell(n2)), "on", Box(b, PayCell(n3)), "on", "BatchDele", "删除");
        Assert.Null(Col("wan_Pay", "PayID", "PayID", p2));
        Assert.Null(Col("wan_Pay", "PayID", "PayID", p3));
    }
}
