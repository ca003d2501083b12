/*
 * Checks the public lists, detail pages and searches, and the studio page, against rows each test
 * seeds with Db. Helpers create games, studios with their game links, and orders marked as
 * reviewed by admin. Grid, RowHtml and Row cut one grid or one row out of the page, so assertions
 * read a single table rather than the whole page. PagerA tests the first two pages of an
 * eleven-row list, while AllPages walks every page and joins the grids, so a row is found even
 * when shared data pushes it past page 1. Link markers end in a quote or "<" so that one id or
 * suffix cannot match inside a longer one.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web;
using Site;
using Xunit;

/// <summary>Front site lists, details and searches, and the studio page (DLPage).</summary>
public class FrontListTests
{
    /// <summary>
    /// Prefix of content-area controls. The pager buttons are posted back by their full name built
    /// from it.
    /// </summary>
    const string C = "ctl00$CenterContent$";

    static int Id(string sql, params object[] v) => Convert.ToInt32(Db.Scalar(sql, v));

    /// <summary>
    /// GameNum starts at 0 so that the game-view test can see it rise to exactly 1.
    /// </summary>
    static int Game(string name)
    {
        Db.Execute("insert into wan_Game (GameName, GameRank, GameNum) values (@p0, 100, 0)", name);
        return Id("select GameID from wan_Game where GameName=@p0", name);
    }

    /// <summary>A studio (login and profile) in a region levelling the given games; state 1 = approved.</summary>
    static int Studio(string name, int state, int address, params int[] games)
    {
        // Each studio is a wan_Users login plus a wan_Practice profile tied to it by UserID. The
        // profile's intro holds markup and it carries a card number, so the studio page test can
        // check that the intro renders as HTML and that the card number never appears.
        Db.Execute("insert into wan_Users (UserName, Password, State) values (@p0, @p1, @p2)", name, Db.Hash("pw"), state);
        int user = Id("select UserID from wan_Users where UserName=@p0", name);
        Db.Execute("insert into wan_Practice (UserID, PracticeName, AddressID, PracticeSimple, PracticeIntro, PracticeQQ, PracticeCardID) values (@p0, @p1, @p2, @p3, '<b>本室介绍</b>', '7654321', '110101199001011234')", user, name, address, "简介" + name);
        int id = Id("select PracticeID from wan_Practice where UserID=@p0", user);
        // Each game link row copies the game's name from wan_Game and carries the studio's
        // AddressID.
        foreach (int g in games)
            Db.Execute("insert into wan_PGame (PracticeID, GameID, GameName, AddressID) select @p0, GameID, GameName, @p1 from wan_Game where GameID=@p2", id, address, g);
        return id;
    }

    /// <summary>An order as Pr_AddBusiness writes it (5 days' task, 2 days' delay), reviewed by admin.</summary>
    static int Order(int game, string qq, int shengHe, DateTime start, int state = 0, int practice = 0, string practiceName = "")
    {
        // GameMessage is unique per order and is used to find the new id. The account stored in
        // BGameID is "帐号" followed by that message minus its first character, so the details test
        // can rebuild it.
        string msg = Db.Unique("单");
        Db.Execute("insert into wan_Business (GameID, GameMessage, BGameID, GameTask, DelayTime, GameStart, QQ, Mobile, PracticeName, PracticeID, Card, ShengHe, State, CreateTime, UserID) values (@p0, @p1, @p2, '5天等级从10到60', 2, @p3, @p4, '13912345678', @p5, @p6, '顾客提供', @p7, @p8, now(), (select UserID from wan_Admin where UserName='admin'))",
            game, msg, "帐号" + msg.Substring(1), start, qq, practiceName, practice, shengHe, state);
        return Id("select BusinessID from wan_Business where GameMessage=@p0", msg);
    }

    /// <summary>The rendered table of the grid with this ID.</summary>
    static string Grid(Browser b, string id) => Regex.Match(b.Html, "<table[^>]*id=\"[^\"]*_" + id + "\".*?</table>", RegexOptions.Singleline).Value;

    /// <summary>The markup of the grid row that holds <paramref name="marker"/>.</summary>
    static string RowHtml(string grid, string marker) => Regex.Matches(grid, "<tr.*?</tr>", RegexOptions.Singleline).Cast<Match>().Select(m => m.Value).FirstOrDefault(r => r.Contains(marker)) ?? "";

    /// <summary>The text of that row, tags out and white space folded.</summary>
    static string Row(string grid, string marker) => Regex.Replace(Regex.Replace(RowHtml(grid, marker), "<[^>]+>", " "), "\\s+", " ");

    /// <summary>Pager A with eleven rows made oldest first: next, and GO by number (text that is not a number keeps the page).</summary>
    static void PagerA(string url, string grid, IList<string> links)
    {
        var b = new Browser();
        b.Get(url);
        // Rows are newest first, ten to a page. links[10], made last, is on page 1, and links[0],
        // the eleventh newest, is pushed to page 2.
        Assert.Contains(links[10], Grid(b, grid));
        Assert.DoesNotContain(links[0], Grid(b, grid));
        Assert.Contains("第1页", b.Text);
        Assert.True(int.Parse(Regex.Match(b.Text, "共(\\d+)条").Groups[1].Value) >= links.Count, b.Text); // every row, not those of the page
        b.PostBack(C + "btnNext");
        Assert.Contains(links[0], Grid(b, grid));
        Assert.DoesNotContain(links[10], Grid(b, grid));
        Assert.Contains("第2页", b.Text);
        // A GO with "x" leaves the list on page 2, and a GO with 1 returns to the page holding
        // links[10].
        b.Post(b.Name("txtGoPage"), "x", b.Name("btnGO"), "GO");
        Assert.Contains("第2页", b.Text);
        b.Post(b.Name("txtGoPage"), "1", b.Name("btnGO"), "GO");
        Assert.Contains(links[10], Grid(b, grid));
    }

    /// <summary>Pager B: every page of the current list, through 下一页.</summary>
    static string AllPages(Browser b, string grid)
    {
        // The page count m is read from the "页次：n/m" text, then NextPage is posted m − 1 times.
        // For example, with m = 2 one postback is made and two grids are joined.
        int pages = int.Parse(Regex.Match(b.Text, "页次：\\d+/(\\d+)").Groups[1].Value);
        string all = Grid(b, grid);
        for (int p = 2; p <= pages; p++)
        {
            b.PostBack(C + "NextPage");
            // Each step must move the page number forward; otherwise the joined text could repeat
            // one page and hide rows.
            Assert.Contains("页次：" + p + "/", b.Text);
            all += Grid(b, grid);
        }
        return all;
    }

    [Fact]
    public void SiteNoticesAreListedNewestFirstAndPaged()
    {
        string t = Db.Unique("公告");
        var links = Enumerable.Range(0, 11).Select(i =>
        {
            Db.Execute("insert into wan_Notice (NoticeTitle, NoticeBody, UserID) values (@p0, 'x', 1)", t + "-" + i);
            // The trailing quote closes the href, so the link for an id such as 51 cannot match
            // inside the one for 510.
            return "Notice.aspx?NoticeID=" + Id("select NoticeID from wan_Notice where NoticeTitle=@p0", t + "-" + i) + "'";
        }).ToList();
        PagerA("AllNotice.aspx", "grvMoveMent", links);
    }

    [Fact]
    public void OneSiteNoticeAndOneStudioNoticeAreShown()
    {
        string t = Db.Unique("公告");
        // A fixed NoticeTime lets the page's date format be checked.
        Db.Execute("insert into wan_Notice (NoticeTitle, NoticeBody, NoticeTime) values (@p0, '站内公告正文', '2024-03-05 10:00:00')", t);
        var b = new Browser();
        b.Get("Notice.aspx?NoticeID=" + Id("select NoticeID from wan_Notice where NoticeTitle=@p0", t));
        Assert.Contains("站内公告 " + t, b.Text);
        Assert.Contains("站内公告正文", b.Text);
        Assert.Contains("2024/3/5", b.Text);
        // Studio notices live in wan_PrNotice and are opened with the ID key instead of NoticeID;
        // the heading then changes.
        Db.Execute("insert into wan_PrNotice (UserID, NoticeTitle, NoticeBody) values (0, @p0, '工作室公告正文')", t);
        b.Get("Notice.aspx?ID=" + Id("select NoticeID from wan_PrNotice where NoticeTitle=@p0", t));
        Assert.Contains("代练吧公告 " + t, b.Text);
        Assert.Contains("工作室公告正文", b.Text);
        // A non-numeric NoticeID shows no publish time.
        b.Get("Notice.aspx?NoticeID=abc");
        Assert.DoesNotContain("发布时间： 2", b.Text);
    }

    [Fact]
    public void WorkNewsAreListedPagedAndShown()
    {
        string t = Db.Unique("动态");
        var ids = Enumerable.Range(0, 11).Select(i =>
        {
            Db.Execute("insert into wan_MoveMent (MoveMentTitle, MoveMentBody, MoveMentTime) values (@p0, @p1, '2024-03-05 10:00:00')", t + "-" + i, "动态正文" + i);
            return Id("select MoveMentID from wan_MoveMent where MoveMentTitle=@p0", t + "-" + i);
        }).ToList();
        // The same eleven rows drive PagerA, and then one of them is opened as a detail page by
        // its id.
        PagerA("AllMoveMent.aspx", "grvMoveMent", ids.Select(i => "MoveMent.aspx?id=" + i + "'").ToList());
        var b = new Browser();
        b.Get("MoveMent.aspx?id=" + ids[3]);
        Assert.Contains(t + "-3", b.Text);
        Assert.Contains("动态正文3", b.Text);
        Assert.Contains("2024/3/5", b.Text);
    }

    [Fact]
    public void HelpsAreListedPagedAndShown()
    {
        string t = Db.Unique("帮助");
        var ids = Enumerable.Range(0, 11).Select(i =>
        {
            Db.Execute("insert into wan_Help (HelpTitle, HelpBody, ToWho) values (@p0, @p1, 0)", t + "-" + i, "帮助正文" + i);
            return Id("select HelpID from wan_Help where HelpTitle=@p0", t + "-" + i);
        }).ToList();
        // Helps follow the same pattern: paged list first, then one help shown by id.
        PagerA("AllQuestion.aspx", "grvMoveMent", ids.Select(i => "Question.aspx?id=" + i + "'").ToList());
        var b = new Browser();
        b.Get("Question.aspx?id=" + ids[5]);
        Assert.Contains(t + "-5", b.Text);
        Assert.Contains("帮助正文5", b.Text);
    }

    [Fact]
    public void GuestbookIsPagedAndAPostIsSaved()
    {
        string t = Db.Unique("留言");
        for (int i = 0; i < 11; i++)
            Db.Execute("insert into wan_LeaveWord (NickName, LeaveTitle, LeaveBody, ToWho) values ('访客', @p0, 'x', 2)", t + "-" + i);
        // Markers end in "<", the start of the cell's closing tag, so title "-1" cannot match
        // inside "-10".
        PagerA("LeaveWord.aspx", "grvLeaveWord", Enumerable.Range(0, 11).Select(i => t + "-" + i + "<").ToList());

        var b = new Browser();
        b.Get("LeaveWord.aspx");
        // The body carries markup so the test can check that it is stored raw and shown encoded.
        b.Post(b.Name("txtNickName"), "张三", b.Name("txtEmail"), "a@b.cn", b.Name("txtQQ"), "88888", b.Name("txtLeaveTitle"), t, b.Name("txtLeaveBody"), "<i>内容</i>", b.Name("btnLoad"), "提交留言");
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=4", b.Url.PathAndQuery);
        var row = Db.Table("select NickName, Email, QQ, LeaveBody, ToWho, State from wan_LeaveWord where LeaveTitle=@p0", t).Rows[0];
        // The saved row gets ToWho 2 and State 0, values the form itself never posts.
        Assert.Equal("张三|a@b.cn|88888|<i>内容</i>|2|0", string.Join("|", row.ItemArray));
        b.Get("LeaveWord.aspx");
        Assert.Contains("&lt;i&gt;内容&lt;/i&gt;", Grid(b, "grvLeaveWord"));
    }

    [Fact]
    public void GuestbookRefusesEmptyFieldsAndClearsTheForm()
    {
        string t = Db.Unique("留言");
        var b = new Browser();
        b.Get("LeaveWord.aspx");
        // An empty body here, and an empty nickname below, each give code 7 and save no row.
        b.Post(b.Name("txtNickName"), "张三", b.Name("txtLeaveTitle"), t, b.Name("txtLeaveBody"), "", b.Name("btnLoad"), "提交留言");
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=7", b.Url.PathAndQuery);
        b.Get("LeaveWord.aspx");
        b.Post(b.Name("txtNickName"), "", b.Name("txtLeaveTitle"), t, b.Name("txtLeaveBody"), "内容", b.Name("btnLoad"), "提交留言");
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=7", b.Url.PathAndQuery);
        Assert.Equal(0, Id("select count(*) from wan_LeaveWord where LeaveTitle=@p0", t));
        b.Get("LeaveWord.aspx");
        // The reset button clears the inputs: neither the title nor the nickname survives in the
        // returned page or form.
        b.Post(b.Name("txtNickName"), "张三", b.Name("txtLeaveTitle"), t, b.Name("txtLeaveBody"), "内容", b.Name("btnCancle"), "重新填写");
        Assert.DoesNotContain(t, b.Html);
        Assert.DoesNotContain("张三", b.Form().Values);
    }

    [Fact]
    public void CustomerRequestsAreListedNewestFirstPagedWithTheNewMarker()
    {
        int g = Game(Db.Unique("拍游"));
        string t = Db.Unique("需求");
        var now = DateTime.Now;
        var links = Enumerable.Range(0, 11).Select(i =>
        {
            // Times run from ten seconds back (i = 0) to now (i = 10). With newest first,
            // links[10] is on page 1 and links[0] on page 2.
            Db.Execute("insert into wan_Message (MessageLine, GameID, MessageQQ, MessagePhone, MessageOrder, MessageTime) values ('电信一区', @p0, '1', '1', @p1, @p2)", g, t + "-" + i, now.AddSeconds(i - 10));
            return "SearchGame.aspx?ID=" + Id("select MessageID from wan_Message where MessageOrder=@p0", t + "-" + i) + "'";
        }).ToList();
        var b = new Browser();
        b.Get("AllMySearch.aspx");
        Assert.Contains(links[10], Grid(b, "grvSearch"));
        Assert.DoesNotContain(links[0], Grid(b, "grvSearch"));
        // The newest row, made just now, must carry the new.gif marker.
        Assert.Contains("new.gif", RowHtml(Grid(b, "grvSearch"), links[10]));
        b.PostBack(C + "NextPage");
        Assert.Contains("页次：2/", b.Text);
        Assert.Contains(links[0], Grid(b, "grvSearch"));
        // FistPage goes back to page 1.
        b.PostBack(C + "FistPage");
        Assert.Contains(links[10], Grid(b, "grvSearch"));
        b.Cookies.SetCookies(Browser.Root, "ASP.NET_SessionId=gone; path=/"); // the session has run out
        // Paging still reaches page 2 after the session cookie is replaced, so the pager does not
        // depend on the earlier session.
        b.PostBack(C + "NextPage");
        Assert.Contains("页次：2/", b.Text);
    }

    [Fact]
    public void OneRequestShowsQQAndPhoneOnlyToALoggedInStudio()
    {
        int g = Game(Db.Unique("拍游"));
        string t = Db.Unique("需求");
        Db.Execute("insert into wan_Message (MessageLine, GameID, MessageQQ, MessagePhone, MessageOrder) values ('网通二区', @p0, '5551234', '02087654321', @p1)", g, t);
        string url = "SearchGame.aspx?ID=" + Id("select MessageID from wan_Message where MessageOrder=@p0", t);
        var b = new Browser();
        b.Get(url);
        Assert.Contains("网通二区", b.Text);
        Assert.Contains(t, b.Text);
        Assert.DoesNotContain("5551234", b.Text);
        Assert.DoesNotContain("02087654321", b.Text);
        string studio = Db.Unique("s");
        Studio(studio, 1, 1);
        b.Cookies.Add(new System.Net.Cookie("UserName", studio, "/", "127.0.0.1")); // a cookie no login signed
        b.Get(url);
        Assert.DoesNotContain("5551234", b.Text);
        // Only a real login, not the hand-made cookie, reveals the QQ and phone fields.
        b = new Browser().LoginStudio(studio, "pw");
        b.Get(url);
        Assert.Contains("QQ： 5551234", b.Text);
        Assert.Contains("电话： 02087654321", b.Text);
        Assert.Contains("需求： " + t, b.Text);
    }

    [Fact]
    public void ApprovedOrdersAreListedOverAllPages()
    {
        int g = Game(Db.Unique("进游"));
        // One approved order (ShengHe 1) and one unreviewed order (ShengHe 0). All pages are
        // joined because other tests' orders may push these past page 1.
        int yes = Order(g, "1", 1, DateTime.Now.AddDays(-1)), no = Order(g, "1", 0, DateTime.Now.AddDays(-1));
        var b = new Browser();
        b.Get("GameSearch.aspx");
        string all = AllPages(b, "grdProgress");
        Assert.Contains("Details.aspx?ID=" + yes + "'", all);
        Assert.DoesNotContain("Details.aspx?ID=" + no + "'", all);
    }

    [Fact]
    public void OrdersByQQShowStateAndDaysLeftAndArePaged()
    {
        int g = Game(Db.Unique("进游"));
        // Db.Unique with an empty prefix gives a QQ value unique to this test, so the QQ search
        // sees only these orders.
        string qq = Db.Unique("");
        int going = Order(g, qq, 1, DateTime.Now.AddDays(-1));
        int done = Order(g, qq, 1, DateTime.Now.AddDays(-1), state: 1);
        int later = Order(g, qq, 1, DateTime.Now.AddDays(3));
        int late = Order(g, qq, 1, DateTime.Now.AddDays(-30));
        int hidden = Order(g, qq, 0, DateTime.Now.AddDays(-1));
        var b = new Browser();
        b.Get("GameSearch.aspx?QQ=" + qq);
        string grid = Grid(b, "grdProgress");
        // Row strips tags, so cells read as space-separated words. A state-0 order started a day
        // back shows the in-progress label with 5 days left. State 1 shows the done label with the
        // same count. A start three days ahead shows the accepted label and 9 days. Thirty days
        // back shows neither label nor days.
        Assert.Contains(" 代练中 剩余5天 ", Row(grid, "ID=" + going + "'"));
        Assert.Contains(" 已完成 剩余5天 ", Row(grid, "ID=" + done + "'"));
        Assert.Contains(" 已受理 剩余9天 ", Row(grid, "ID=" + later + "'"));
        Assert.DoesNotContain("代练中", Row(grid, "ID=" + late + "'"));
        Assert.DoesNotContain("剩余", Row(grid, "ID=" + late + "'"));
        Assert.DoesNotContain("ID=" + hidden + "'", grid);

        // Seven more approved orders make 4 + 7 = 11 for this QQ; the ShengHe 0 order does not
        // count. The page loaded earlier still shows its single-page pager disabled.
        for (int i = 0; i < 7; i++) Order(g, qq, 1, DateTime.Now);
        Assert.Matches("GoToPage\"[^>]*disabled", b.Html); // one page so far
        // Searching again reloads the list. Eleven rows split into ten and one, so the pager is
        // enabled, page 2 of 2 holds one row with one "查看" link, and the QQ box comes back empty.
        b.Post(b.Name("txtQQ"), qq, b.Name("btnQQ"), "查询");
        Assert.DoesNotMatch("GoToPage\"[^>]*disabled", b.Html);
        Assert.Equal("", b.Form()[b.Name("txtQQ")]);
        Assert.Contains("共11条记录", b.Text);
        Assert.Contains("ID=" + going + "'", Grid(b, "grdProgress"));
        b.PostBack(C + "NextPage");
        Assert.Contains("页次：2/2", b.Text);
        Assert.Single(Regex.Matches(Grid(b, "grdProgress"), "查看").Cast<Match>());
    }

    [Fact]
    public void OrderIsFoundByNumberByBoxAndById()
    {
        int g = Game(Db.Unique("进游"));
        int yes = Order(g, "1", 1, DateTime.Now), no = Order(g, "1", 0, DateTime.Now);
        var b = new Browser();
        // Both the BusinessID and the ID query keys find the one approved order.
        b.Get("GameSearch.aspx?BusinessID=" + yes);
        Assert.Single(Regex.Matches(Grid(b, "grdProgress"), "查看").Cast<Match>());
        Assert.Contains("ID=" + yes + "'", Grid(b, "grdProgress"));
        b.Get("GameSearch.aspx?ID=" + yes);
        Assert.Contains("ID=" + yes + "'", Grid(b, "grdProgress"));
        // A box search for the unreviewed order renders no grid at all, so Grid returns an empty
        // string.
        b.Post(b.Name("txtID"), no.ToString(), b.Name("btnID"), "查询");
        Assert.Equal("", Grid(b, "grdProgress"));
        b.Post(b.Name("txtID"), yes.ToString(), b.Name("btnID"), "查询");
        Assert.Contains("ID=" + yes + "'", Grid(b, "grdProgress"));
        b.Post(b.Name("txtID"), yes + "号", b.Name("btnID"), "查询"); // not a number: no order
        Assert.Equal("", Grid(b, "grdProgress"));
        b.Get("GameSearch.aspx?BusinessID=abc");
        Assert.Equal("", Grid(b, "grdProgress"));
    }

    [Fact]
    public void OrdersAreFoundByGame()
    {
        int g1 = Game(Db.Unique("进游")), g2 = Game(Db.Unique("进游"));
        int a = Order(g1, "1", 1, DateTime.Now), c = Order(g2, "1", 1, DateTime.Now), d = Order(g2, "1", 0, DateTime.Now);
        var b = new Browser();
        b.Get("GameSearch.aspx");
        foreach (int g in new[] { g2, g1 })
        {
            // Each game is searched in turn, and each time only that game's approved order is
            // listed.
            b.Post(b.Name("ddlGame"), g.ToString(), b.Name("btnGame"), "查询");
            string grid = Grid(b, "grdProgress");
            Assert.Equal(g == g1, grid.Contains("ID=" + a + "'"));
            Assert.Equal(g == g2, grid.Contains("ID=" + c + "'"));
            Assert.DoesNotContain("ID=" + d + "'", grid);
        }
    }

    [Fact]
    public void OrderDetailsAreFullForALoggedInStudioOnly()
    {
        string gname = Db.Unique("详游"), studio = Db.Unique("s");
        int g = Game(gname), p = Studio(studio, 1, 1, g);
        int id = Order(g, "3456789", 1, DateTime.Now.AddDays(-1), practice: p, practiceName: studio);
        string account = "帐号" + Db.Scalar("select GameMessage from wan_Business where BusinessID=@p0", id).ToString().Substring(1);
        // Agreemet is the column name as it stands. The angle brackets in its value check that the
        // page encodes the text.
        Db.Execute("update wan_Business set Agreemet='<<按时完成>>' where BusinessID=@p0", id);
        var b = new Browser();
        b.Get("Details.aspx?ID=" + id);
        Assert.Contains("&lt;&lt;按时完成&gt;&gt;", b.Html); // what the customer typed is shown as text
        // An anonymous visitor sees the summary, state, days left, studio, task, card and
        // reviewer, but not the account, QQ or mobile.
        foreach (var s in new[] { "订单号： " + id, "状态： 代练中", "剩余时间： 剩余5天", "游戏： " + gname, "代练工作室： " + studio, "5天等级从10到60", "点卡： 顾客提供", "审核人： admin" })
            Assert.Contains(s, b.Text);
        Assert.DoesNotContain(account, b.Text);
        Assert.DoesNotContain("3456789", b.Text);
        Assert.DoesNotContain("13912345678", b.Text);
        b.Cookies.Add(new System.Net.Cookie("UserName", studio, "/", "127.0.0.1")); // a cookie no login signed
        b.Get("Details.aspx?ID=" + id);
        Assert.DoesNotContain("13912345678", b.Text);
        b = new Browser().LoginStudio(studio, "pw");
        b.Get("Details.aspx?ID=" + id);
        foreach (var s in new[] { "订单号： " + id, "状态： 代练中", "游戏帐号： " + account, "QQ： 3456789", "手机： 13912345678", "审核人： admin" })
            Assert.Contains(s, b.Text);
    }

    [Fact]
    public void ApprovedStudiosAreListedOverAllPages()
    {
        string a = Db.Unique("室"), p = Db.Unique("室");
        // The State 0 studio must not appear on any page.
        int ida = Studio(a, 1, 1), idp = Studio(p, 0, 1);
        var b = new Browser();
        b.Get("DLSearch.aspx");
        Assert.Contains("所有地区", b.Text);
        string all = AllPages(b, "grvPractice");
        Assert.Contains("DLPage.aspx?ID=" + ida + "'", all);
        Assert.DoesNotContain("DLPage.aspx?ID=" + idp + "'", all);
    }

    [Fact]
    public void StudiosOfAGameArePagedAndTheGameViewIsCounted()
    {
        string gname = Db.Unique("室游");
        int g = Game(gname), other = Game(Db.Unique("室游"));
        // Eleven approved studios in region 2 level both games. One studio levels only the other
        // game, and one levels this game but is not approved.
        var ids = Enumerable.Range(0, 11).Select(i => Studio(Db.Unique("室"), 1, 2, g, other)).ToList();
        int none = Studio(Db.Unique("室"), 1, 2, other), waiting = Studio(Db.Unique("室"), 0, 2, g);
        var b = new Browser();
        // Opening the game's list counts one view. The count is read again after NextPage to show
        // that a postback adds no second view.
        b.Get("DLSearch.aspx?ID=" + g + "&name=" + Uri.EscapeDataString(gname));
        Assert.Equal(1, Id("select GameNum from wan_Game where GameID=@p0", g));
        Assert.Contains("游戏：" + gname, b.Text.Replace(" ", ""));
        // Eleven matches split into ten on page 1 and one on page 2.
        Assert.Contains("本页共 10 个", b.Text);
        string page1 = Grid(b, "grvPractice");
        b.PostBack(C + "NextPage");
        string all = page1 + Grid(b, "grvPractice");
        Assert.Contains("页次：2/2", b.Text);
        Assert.All(ids, id => Assert.Contains("DLPage.aspx?ID=" + id + "'", all));
        Assert.DoesNotContain("DLPage.aspx?ID=" + none + "'", all);
        Assert.DoesNotContain("DLPage.aspx?ID=" + waiting + "'", all); // not yet approved
        Assert.Equal(1, Id("select GameNum from wan_Game where GameID=@p0", g));

        b.Get("DLSearch.aspx");
        Assert.Contains("src=\"images/search.png\"", b.Html);
        using (var client = new System.Net.WebClient()) Assert.NotEmpty(client.DownloadData(new Uri(Browser.Root, "images/search.png")));
        // btnSearch is an image button, so the post carries click coordinates. Region 3 holds none
        // of these studios, so the list fits one page and the pager stays disabled.
        b.Post(b.Name("ddlGame"), g.ToString(), b.Name("ddlAddress"), "3", b.Name("btnSearch") + ".x", "3", b.Name("btnSearch") + ".y", "3");
        Assert.Matches("GoToPage\"[^>]*disabled", b.Html); // none there: one page
        b.Post(b.Name("ddlGame"), g.ToString(), b.Name("ddlAddress"), "2", b.Name("btnSearch") + ".x", "3", b.Name("btnSearch") + ".y", "3");
        Assert.Contains("共11条记录", b.Text);
        Assert.DoesNotMatch("GoToPage\"[^>]*disabled", b.Html);
        all = AllPages(b, "grvPractice");
        Assert.Contains("页次：2/2", b.Text);
        Assert.All(ids, id => Assert.Contains("DLPage.aspx?ID=" + id + "'", all));
    }

    [Fact]
    public void EachStudioRowListsItsGamesAndLinks()
    {
        string g1 = Db.Unique("行游"), g2 = Db.Unique("行游"), name = Db.Unique("室");
        int id1 = Game(g1), id2 = Game(g2), p = Studio(name, 1, 3, id1, id2);
        var b = new Browser();
        b.Get("DLSearch.aspx?ID=" + id1 + "&name=x");
        // The row is found by its studio link, then checked for both game options and for its
        // notice and order links with the name URL-encoded.
        string row = RowHtml(Grid(b, "grvPractice"), "DLPage.aspx?ID=" + p + "'");
        Assert.Contains(">" + g1 + "</option>", row);
        Assert.Contains(">" + g2 + "</option>", row);
        Assert.Contains("PracticeNotice.aspx?id=" + p + "&amp;name=" + HttpUtility.UrlEncode(name) + "'", row);
        Assert.Contains("Order.aspx?ID=" + p + "&amp;Name=" + HttpUtility.UrlEncode(name) + "'", row);
        // The region list links AddressID 3 by its region name.
        Assert.Contains("DLSearch.aspx?idd=3&amp;adname=" + HttpUtility.UrlEncode("天津") + "'", b.Html);
    }

    [Fact]
    public void StudiosAreFoundByRegionAndBySearch()
    {
        int g = Game(Db.Unique("区游"));
        string inHenan = Db.Unique("室"), inZhejiang = Db.Unique("室");
        // Regions 8 and 7 each hold one approved studio; an unapproved studio also sits in region
        // 8.
        int h = Studio(inHenan, 1, 8, g), z = Studio(inZhejiang, 1, 7, g), waiting = Studio(Db.Unique("室"), 0, 8, g);
        var b = new Browser();
        b.Get("DLSearch.aspx?idd=8&adname=" + Uri.EscapeDataString("河南"));
        Assert.Contains("地区：河南", b.Text.Replace(" ", ""));
        var henan = AllPages(b, "grvPractice");
        Assert.Contains("DLPage.aspx?ID=" + h + "'", henan);
        Assert.DoesNotContain("DLPage.aspx?ID=" + waiting + "'", henan); // not yet approved
        // No page of the region 7 list may hold the region 8 studio.
        b.Get("DLSearch.aspx?idd=7&adname=x");
        Assert.DoesNotContain("DLPage.aspx?ID=" + h + "'", AllPages(b, "grvPractice"));

        b.Get("DLSearch.aspx");
        b.Post(b.Name("ddlGame"), g.ToString(), b.Name("ddlAddress"), "8", b.Name("btnSearch") + ".x", "3", b.Name("btnSearch") + ".y", "3");
        Assert.Contains("地区：河南", b.Text.Replace(" ", ""));
        Assert.Contains("DLPage.aspx?ID=" + h + "'", Grid(b, "grvPractice"));
        Assert.DoesNotContain("DLPage.aspx?ID=" + z + "'", Grid(b, "grvPractice"));
        // With region 8 chosen, the region 7 studio's name finds nothing. Choosing region 7 finds
        // exactly that one studio.
        b.Post(b.Name("ddlGame"), g.ToString(), b.Name("ddlAddress"), "8", b.Name("txtPracticeName"), inZhejiang, b.Name("btnSearch") + ".x", "3", b.Name("btnSearch") + ".y", "3");
        Assert.Equal("", Grid(b, "grvPractice"));
        b.Post(b.Name("ddlGame"), g.ToString(), b.Name("ddlAddress"), "7", b.Name("txtPracticeName"), inZhejiang, b.Name("btnSearch") + ".x", "3", b.Name("btnSearch") + ".y", "3");
        Assert.Contains("DLPage.aspx?ID=" + z + "'", Grid(b, "grvPractice"));
        Assert.Contains("本页共 1 个", b.Text);
    }

    [Fact]
    public void StudioNoticesArePaged()
    {
        string name = Db.Unique("室");
        int p = Studio(name, 1, 1);
        int user = Id("select UserID from wan_Practice where PracticeID=@p0", p);
        var links = Enumerable.Range(0, 11).Select(i =>
        {
            Db.Execute("insert into wan_PrNotice (UserID, NoticeTitle, NoticeBody) values (@p0, @p1, 'x')", user, name + "-" + i);
            return "Notice.aspx?ID=" + Id("select NoticeID from wan_PrNotice where NoticeTitle=@p0", name + "-" + i) + "'";
        }).ToList();
        PagerA("PracticeNotice.aspx?id=" + p + "&name=" + name, "grvNotice", links);
        var b = new Browser();
        b.Get("PracticeNotice.aspx?id=" + p + "&name=" + name);
        Assert.Contains(name + "公告", b.Text);
        // Eleven notices at ten per page give two pages.
        Assert.Contains("第1页,共11条/2页", b.Text);
        // A non-numeric studio id renders no notice grid.
        b.Get("PracticeNotice.aspx?id=x&name=" + name);
        Assert.Equal("", Grid(b, "grvNotice"));
    }

    [Fact]
    public void StudioPageShowsItsDetailsNoticesAndApprovedOrders()
    {
        string name = Db.Unique("室");
        int g = Game(Db.Unique("页游")), p = Studio(name, 1, 5, g);
        int user = Id("select UserID from wan_Practice where PracticeID=@p0", p);
        Db.Execute("insert into wan_PrNotice (UserID, NoticeTitle, NoticeBody) values (@p0, @p1, 'x'), (@p0, @p2, 'y')", user, name + "-a", name + "-b");
        // Two approved orders and one unreviewed order for this studio; only the approved ones may
        // be linked.
        int yes1 = Order(g, "1", 1, DateTime.Now, practice: p), yes2 = Order(g, "1", 1, DateTime.Now, practice: p), no = Order(g, "1", 0, DateTime.Now, practice: p);
        var b = new Browser();
        b.Get("DLPage.aspx?ID=" + p);
        foreach (var s in new[] { name, "所在地区： 广东", "简介： 简介" + name, "QQ： 7654321", "本室介绍", name + "-a", name + "-b" })
            Assert.Contains(s, b.Text);
        // The intro renders as HTML, while the card number never reaches the page.
        Assert.Contains("<b>本室介绍</b>", b.Html);
        Assert.DoesNotContain("110101199001011234", b.Html);
        foreach (int id in new[] { yes1, yes2 }) Assert.Contains("Details.aspx?ID=" + id + "'", b.Html);
        Assert.DoesNotContain("Details.aspx?ID=" + no + "'", b.Html);
        Assert.Contains("PracticeNotice.aspx?id=" + p + "&amp;name=" + HttpUtility.UrlEncode(name) + "\"", b.Html);
        Assert.Contains("Order.aspx?ID=" + p + "&amp;Name=" + HttpUtility.UrlEncode(name) + "\"", b.Html);
        // A non-numeric id and id 0 both render the page without the studio introduction.
        b.Get("DLPage.aspx?ID=abc");
        Assert.DoesNotContain("工作室介绍", b.Text);
        b.Get("DLPage.aspx?ID=0");
        Assert.DoesNotContain("工作室介绍", b.Text);
    }
}
