/*
 * Drives the public front pages through Browser against a shared database. Each test seeds rows
 * with Db, loads or posts pages, then checks the rendered HTML or text and, where a form writes,
 * the resulting rows. Seed values come from Db.Unique, so assertions can pick out this test's rows
 * among those that other tests leave behind. In every test, each Post or PostBack comes after a
 * Get of the page whose form it submits. Logins go through Browser.LoginStudio.
 */
using System;
using System.Linq;
using System.Net;
using Site;
using Xunit;

// DeskTop.Master, UserLogin.ascx, Default.aspx and the front information pages.
public class FrontFrameTests
{
    const string C = "ctl00$CenterContent$";
    /// <summary>
    /// Control-name prefix of the master's login box; the login test uses it to check that the
    /// password field is gone once signed in.
    /// </summary>
    const string L = "ctl00$user$";

    /// <summary>
    /// Adds a login row with a hashed password and the given State. The tests use State 1 for a
    /// studio that may log in, and 0 or 2 for studios that must be refused.
    /// </summary>
    static string MakeStudio(int state, string password = "secret1")
    {
        var name = Db.Unique("st");
        Db.Execute("insert into wan_Users (UserName, Password, State) values (@p0, @p1, @p2)", name, Db.Hash(password), state);
        return name;
    }

    /// <summary>
    /// The new id is read back by name, so the name must be unique to this test or the scalar could
    /// return another game's id.
    /// </summary>
    static int MakeGame(string name)
    {
        Db.Execute("insert into wan_Game (GameName) values (@p0)", name);
        return Convert.ToInt32(Db.Scalar("select GameID from wan_Game where GameName=@p0", name));
    }

    // Runs an insert, then the select that finds the new row's id (both take the same values).
    static int Id(string insert, string select, params object[] values)
    {
        // Both statements get the whole values array, so the select may use any subset of it. In
        // the home test the select uses only @p5, the PracticeName, which the "a", "b" and "c"
        // prefixes keep distinct per row.
        Db.Execute(insert, values);
        return Convert.ToInt32(Db.Scalar(select, values));
    }

    /// <summary>
    /// Gives null when the site set no cookie of that name; the refusal test relies on this to
    /// prove no login happened.
    /// </summary>
    static string Cookie(Browser b, string name) => b.Cookies.GetCookies(Browser.Root)[name]?.Value;

    static Browser Login(string name, string password) => new Browser().LoginStudio(name, password);

    /// <summary>
    /// Seeds one notice and one help, then checks the master frame as Move.aspx renders it: skin,
    /// title, logo, footer, latest lists and the top menu links.
    /// </summary>
    [Fact]
    public void MasterShowsLogoSkinTitleFooterNoticesAndHelps()
    {
        var notice = Db.Unique("公告");
        var help = Db.Unique("帮助");
        Db.Execute("insert into wan_Notice (NoticeTitle, NoticeBody, NoticeTime) values (@p0, 'x', now())", notice);
        var noticeId = Db.Scalar("select NoticeID from wan_Notice where NoticeTitle=@p0", notice);
        Db.Execute("insert into wan_Help (HelpTitle, HelpBody, ToWho, CreateTime) values (@p0, 'x', 0, now())", help);
        var helpId = Db.Scalar("select HelpID from wan_Help where HelpTitle=@p0", help);
        var company = Db.Table("select CompanyTitle, CompanyAddress, Url from wan_Company").Rows[0];

        var b = new Browser();
        b.Get("Move.aspx");
        Assert.Contains("<link href='App_Themes/Win/StyleSheet.css'", b.Html);
        // Carriage returns are dropped so that the expected newline-and-tab before the title
        // matches whatever line endings the page writes.
        Assert.Contains("<title>\n\t" + company["CompanyTitle"], b.Html.Replace("\r", ""));
        // Any leading slash in the stored logo path is trimmed, because the page emits the path
        // relative. The same trimmed path is downloaded below.
        Assert.Contains("src=\"" + company["Url"].ToString().TrimStart('/') + "\"", b.Html);
        Assert.Contains(company["CompanyAddress"].ToString(), b.Text);
        Assert.Contains("href='Notice.aspx?NoticeID=" + noticeId + "'", b.Html);
        Assert.Contains("href='Question.aspx?id=" + helpId + "'", b.Html);
        // The expected notice title is cut to its first ten characters plus "...", so a Db.Unique
        // title must be longer than ten characters.
        Assert.Contains(notice.Substring(0, 10) + "...", b.Text);
        foreach (var link in new[] { "Default", "GameSearch", "DLSearch", "Order", "PayMoney", "CustomCenter", "Relationship", "WebSiteInfo" })
            Assert.Contains("href=\"" + link + ".aspx\"", b.Html);
        // Downloading the stylesheet, the marker image and the logo proves that the referenced
        // files exist, not just that the markup names them.
        using (var client = new WebClient())
        {
            Assert.NotEmpty(client.DownloadData(new Uri(Browser.Root, "App_Themes/Win/StyleSheet.css")));
            Assert.NotEmpty(client.DownloadData(new Uri(Browser.Root, "App_Themes/Win/Images/new.gif")));
            Assert.NotEmpty(client.DownloadData(new Uri(Browser.Root, company["Url"].ToString().TrimStart('/'))));
        }
    }

    [Fact]
    public void ApprovedStudioLogsInAndTheLoginIsRecorded()
    {
        var name = MakeStudio(1);
        var b = Login(name, "secret1");
        Assert.NotNull(Cookie(b, "UserName"));
        Assert.DoesNotContain(name, Cookie(b, "UserName")); // signed, not the bare name
        Assert.Contains("欢迎您， " + name, b.Text);
        Assert.Contains("<title>\n\t" + Db.Scalar("select CompanyTitle from wan_Company"), b.Html.Replace("\r", "")); // kept after a postback
        Assert.Contains("href=\"User/User_index.aspx\"", b.Html);
        // The row must count exactly one login and record the loopback address, since the tests
        // reach the site locally.
        var row = Db.Table("select LoginTimes, LastLoginIP, LastLoginTime from wan_Users where UserName=@p0", name).Rows[0];
        Assert.Equal(1, Convert.ToInt32(row["LoginTimes"]));
        Assert.Equal("127.0.0.1", row["LastLoginIP"]);
        // A plain Get of another page keeps the greeting and drops the login fields, so the
        // signed-in state travels in the cookie rather than in the postback.
        b.Get("WebSiteInfo.aspx");
        Assert.Contains("欢迎您， " + name, b.Text);
        Assert.DoesNotContain(L + "txtPassword", b.Html);
    }

    [Fact]
    public void WrongPasswordUnapprovedOrLockedStudioAndEmptyFieldsAreRefused()
    {
        // Three refusals are tried: an approved studio with a wrong password, a studio in State 0
        // and a studio in State 2. Each must end at error code 2 and leave no UserName cookie.
        var good = MakeStudio(1);
        foreach (var (name, password) in new[] { (good, "wrong1"), (MakeStudio(0), "secret1"), (MakeStudio(2), "secret1") })
        {
            var b = Login(name, password);
            Assert.Equal("/Error/Msg.aspx?ErrorUrl=2", b.Url.PathAndQuery);
            Assert.Null(Cookie(b, "UserName"));
        }
        // An empty password gives a different code, 1. The LoginTimes check that follows shows
        // that none of the refused attempts was counted as a login.
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=1", Login(good, "").Url.PathAndQuery);
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select LoginTimes from wan_Users where UserName=@p0", good)));
    }

    [Fact]
    public void HomeListsGamesAndLatestOrdersWithTheirState()
    {
        var g1 = Db.Unique("游戏"); var g2 = Db.Unique("游戏");
        int id1 = MakeGame(g1), id2 = MakeGame(g2);
        // GameStart is now plus @p3 days and State is @p4. The rows are: running (start a day
        // back, state 0), done (state 1) and later (start two days ahead, state 0). Each must show
        // its own state label.
        const string insert = "insert into wan_Business (GameID, GameTask, DelayTime, GameStart, ShengHe, State, PracticeName) values (@p0, @p1, @p2, now() + interval @p3 day, 1, @p4, @p5)";
        const string select = "select BusinessID from wan_Business where PracticeName=@p5";
        var running = Id(insert, select, id1, "5天等级从1到60", 1, -1, 0, "a" + g1);
        var done = Id(insert, select, id2, "3天等级从1到30", 0, -1, 1, "b" + g1);
        var later = Id(insert, select, id2, "3天等级从1到30", 0, 2, 0, "c" + g1);
        var b = new Browser();
        b.Get(""); // the bare root address opens the home page
        Assert.Contains("href='DLSearch.aspx?ID=" + id1 + "&amp;name=", b.Html);
        Assert.Contains(g2, b.Text);
        // Each row reads as id, game, task, studio name, date and state label, separated by single
        // spaces. All three rows are expected with today's date, even though their GameStart
        // offsets differ.
        Assert.Contains(running + " " + g1 + " 5天等级从1到60 a" + g1 + " " + DateTime.Now.ToString("yyyy-MM-dd") + " 代练中", b.Text);
        Assert.Contains(done + " " + g2 + " 3天等级从1到30 b" + g1 + " " + DateTime.Now.ToString("yyyy-MM-dd") + " 已完成", b.Text);
        Assert.Contains(later + " " + g2 + " 3天等级从1到30 c" + g1 + " " + DateTime.Now.ToString("yyyy-MM-dd") + " 已受理", b.Text);
        Assert.Contains("<link href='App_Themes/Win/StyleSheet.css'", b.Html);
    }

    [Fact]
    public void HomeTabsShowLatestRequestsWithTheNewMarker()
    {
        var id = MakeGame(Db.Unique("游戏"));
        var fresh = Db.Unique("新需求");
        var old = Db.Unique("旧需求");
        Db.Execute("insert into wan_Message (MessageLine, GameID, MessageQQ, MessageOrder, MessageTime) values ('电信', @p0, '1', @p1, now())", id, fresh);
        Db.Execute("insert into wan_Message (MessageLine, GameID, MessageQQ, MessageOrder, MessageTime) values ('电信', @p0, '1', @p1, now() - interval 10 day)", id, old);
        var b = new Browser();
        b.Get("Default.aspx");
        // The page opens on another tab, so the new request's first ten characters are absent
        // until LBView2 is posted.
        Assert.DoesNotContain(fresh.Substring(0, 10), b.Text);
        b.PostBack("LBView2");
        Assert.Matches("id=\"Cell2\" class=\"SelectedTopBorder\"", b.Html);
        var freshId = Db.Scalar("select MessageID from wan_Message where MessageOrder=@p0", fresh);
        // The request link must be followed directly by the new.gif image. The question mark is
        // escaped so the regex matches it literally.
        Assert.Matches("href='SearchGame.aspx\\?ID=" + freshId + "'>[^<]*</a> <img border='0' src='App_Themes/Win/Images/new.gif'/>", b.Html);
        var oldId = Db.Scalar("select MessageID from wan_Message where MessageOrder=@p0", old);
        Assert.DoesNotMatch("href='SearchGame.aspx\\?ID=" + oldId + "'>[^<]*</a> <img", b.Html); // ten days old: no marker
        // LBView3 switches to the publish form, and the selected-border class moves to Cell3.
        b.PostBack("LBView3");
        Assert.Contains(b.Name("btnPublish"), b.Html);
        Assert.Matches("id=\"Cell3\" class=\"SelectedTopBorder\"", b.Html);
    }

    [Fact]
    public void CustomerPublishesARequestForTheChosenGame()
    {
        var game = Db.Unique("游戏");
        var id = MakeGame(game);
        var text = Db.Unique("求代练");
        var b = new Browser();
        b.Get("Default.aspx");
        b.PostBack("LBView3");
        // A full post saves the request and lands on message code 4, the same code the guestbook
        // shows after a saved post. The row is then checked field by field.
        b.Post("ddlGame", id.ToString(), "ddlGameLine", "网通", "txtMessageQQ", "123456", "txtMessagePhone", "13800138000",
            "txtMessageOrder", text, "btnPublish", "立即发布需求");
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=4", b.Url.PathAndQuery);
        var row = Db.Table("select * from wan_Message where MessageOrder=@p0", text).Rows[0];
        Assert.Equal(id, Convert.ToInt32(row["GameID"]));
        Assert.Equal("网通", row["MessageLine"]);
        Assert.Equal("123456", row["MessageQQ"]);

        b.Get("Default.aspx");
        b.PostBack("LBView3");
        var unsent = Db.Unique("无QQ");
        // The same form with the QQ box left empty must save nothing.
        b.Post("ddlGame", id.ToString(), "txtMessageQQ", "", "txtMessagePhone", "13800138000", "txtMessageOrder", unsent, "btnPublish", "立即发布需求");
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=3", b.Url.PathAndQuery); // each field is required
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wan_Message where MessageOrder=@p0", unsent)));
    }

    [Fact]
    public void SearchGoesToGameSearchByOrderNumberOrQq()
    {
        var b = new Browser();
        b.Get("Default.aspx");
        // lbSearch is a link button, so it is fired through __EVENTTARGET. A ddlSearch value of 1
        // searches by order number and 2 searches by QQ; each redirects to GameSearch.aspx with
        // the matching query key.
        b.Post("ddlSearch", "1", "txtSearchOrder", "12", "__EVENTTARGET", "lbSearch");
        Assert.Equal("/GameSearch.aspx?BusinessID=12", b.Url.PathAndQuery);
        b.Get("Default.aspx");
        b.Post("ddlSearch", "2", "txtSearchOrder", "123456", "__EVENTTARGET", "lbSearch");
        Assert.Equal("/GameSearch.aspx?QQ=123456", b.Url.PathAndQuery);
        // Search type 0 with text, and type 1 with empty text, both end at error code 6.
        foreach (var (type, text) in new[] { ("0", "12"), ("1", "") })
        {
            b.Get("Default.aspx");
            b.Post("ddlSearch", type, "txtSearchOrder", text, "__EVENTTARGET", "lbSearch");
            Assert.Equal("/Error/Msg.aspx?ErrorUrl=6", b.Url.PathAndQuery);
        }
    }

    [Fact]
    public void HomeSideBoxesShowServiceJoinPhoneNewsNoticesHelpsAndBanks()
    {
        var join = Db.Unique("加盟");
        var joinId = Id("insert into wan_Join (JoinTitle, JoinBody, JoinTime) values (@p0, 'x', now())", "select JoinID from wan_Join where JoinTitle=@p0", join);
        var news = Db.Unique("动态");
        var newsId = Id("insert into wan_MoveMent (MoveMentTitle, MoveMentBody, MoveMentTime) values (@p0, 'x', now())", "select MoveMentID from wan_MoveMent where MoveMentTitle=@p0", news);
        var b = new Browser();
        b.Get("Default.aspx");
        // Every row in wan_Custom must appear as its name and QQ, joined by a full-width colon and
        // a space.
        foreach (System.Data.DataRow r in Db.Table("select RealName, CustomQQ from wan_Custom").Rows)
            Assert.Contains(r["RealName"] + "： " + r["CustomQQ"], b.Text);
        Assert.Contains("href='Join.aspx?id=" + joinId + "'>" + join + "</a>", b.Html);
        Assert.Contains("href='MoveMent.aspx?id=" + newsId + "'", b.Html);
        Assert.Contains("客服电话： " + Db.Scalar("select CompanyPhone from wan_Company order by CompanyID limit 1"), b.Text);
        // Payment rows 1 to 3 are expected to be listed at the start. Row 3 is then hidden by
        // setting IsDisabled to 0, and is set back to 1 in finally so that later tests find it
        // listed again.
        foreach (System.Data.DataRow r in Db.Table("select PayMentName, PayMentDetail from wan_PayMent where PayMentID in (1,2,3)").Rows)
            Assert.Contains(r["PayMentName"] + " ： " + r["PayMentDetail"], b.Text);
        Db.Execute("update wan_PayMent set IsDisabled=0 where PayMentID=3"); // hidden in Admin/PayMentManage.aspx
        try { Assert.DoesNotContain(Db.Scalar("select PayMentDetail from wan_PayMent where PayMentID=3").ToString(), b.Get("Default.aspx")); }
        finally { Db.Execute("update wan_PayMent set IsDisabled=1 where PayMentID=3"); }
    }

    [Fact]
    public void CompanyPagesShowServiceQqsContactsAndIntroduction()
    {
        // The pages show the first company row by CompanyID, so that row supplies the expected
        // values.
        var c = Db.Table("select * from wan_Company order by CompanyID limit 1").Rows[0];
        var b = new Browser();
        b.Get("CustomCenter.aspx");
        foreach (System.Data.DataRow r in Db.Table("select RealName, CustomQQ from wan_Custom").Rows)
            Assert.Contains(r["RealName"] + "：QQ " + r["CustomQQ"], b.Text);
        // Both company pages must show every contact column.
        foreach (var page in new[] { "CustomCenter.aspx", "Relationship.aspx" })
        {
            b.Get(page);
            foreach (var col in new[] { "CompanyName", "CompanyAddress", "CompanyPost", "CompanyPhone", "CompanyFax", "CompanyEmail", "CompanyQQ" })
                Assert.Contains(c[col].ToString(), b.Text);
        }
        // The about page joins the introduction and the phone number with a label between them.
        b.Get("WebSiteInfo.aspx");
        Assert.Contains(c["CompanyInfo"] + " 联系电话： " + c["CompanyPhone"], b.Text);
    }

    [Fact]
    public void JoinShowsOneArticleWithTheCompanyName()
    {
        var title = Db.Unique("加盟");
        var id = Id("insert into wan_Join (JoinTitle, JoinBody, JoinTime) values (@p0, @p1, now())", "select JoinID from wan_Join where JoinTitle=@p0", title, title + "正文");
        var b = new Browser();
        b.Get("Join.aspx?id=" + id);
        Assert.Contains(title + "正文", b.Text);
        Assert.Contains("加入我们 — " + Db.Scalar("select CompanyName from wan_Company order by CompanyID limit 1"), b.Text);
        // A non-numeric id shows no article.
        b.Get("Join.aspx?id=abc");
        Assert.DoesNotContain(title, b.Text);
    }

    [Fact]
    public void AgreementPagesShowTheirTexts()
    {
        var b = new Browser();
        // Each agreement page has a fixed AgreeID. The body is compared with the raw HTML, so it
        // must appear exactly as stored.
        foreach (var (page, id) in new[] { ("DOrder.aspx", 1), ("RegisterAgree.aspx", 2), ("GameOrder.aspx", 3), ("bill.aspx", 4) })
        {
            b.Get(page);
            Assert.Contains(Db.Scalar("select AgreeBody from wan_Agree where AgreeID=@p0", id).ToString(), b.Html);
        }
        b.Get("RegisterAgree.aspx");
        Assert.Contains("href=\"Register.aspx\"", b.Html);
        Assert.Contains(Db.Scalar("select CompanyName from wan_Company order by CompanyID limit 1") + " 代练工作室注册条款", b.Text);
    }

    [Fact]
    public void PayMoneyListsTheShownBankAccountsOnly()
    {
        // IsDisabled is used as the data has it: rows with 1 must be listed and rows with any
        // other value must not.
        var shown = Db.Table("select PayMentName, PayMentDetail, IsDisabled from wan_PayMent").Rows.Cast<System.Data.DataRow>().ToList();
        var b = new Browser();
        b.Get("PayMoney.aspx");
        foreach (var r in shown.Where(r => Convert.ToInt32(r["IsDisabled"]) == 1))
            Assert.Contains(r["PayMentName"] + " " + r["PayMentDetail"], b.Text);
        foreach (var r in shown.Where(r => Convert.ToInt32(r["IsDisabled"]) != 1))
            Assert.DoesNotContain(r["PayMentDetail"].ToString(), b.Text);
        // The page must also link to the three payment pages.
        foreach (var link in new[] { "Alipay", "NetPayWangYin", "bill" })
            Assert.Contains("href=\"" + link + ".aspx\"", b.Html);
    }

    [Fact]
    public void MovePageIsThePlainFrame()
    {
        var b = new Browser();
        // Move.aspx carries its news heading and the master's login box.
        b.Get("Move.aspx");
        Assert.Contains("工作动态", b.Text);
        Assert.Contains(b.Name("txtUserName"), b.Html);
    }
}
