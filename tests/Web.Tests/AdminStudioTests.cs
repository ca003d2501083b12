/*
 * Drives the admin pages for studios, site-studio messages and the guestbook through a browser
 * logged in as an admin, and checks both the rendered text and the database rows behind it.
 * Helpers seed rows directly: Studio makes a login with its practice row, Message a site-studio
 * message dated far ahead, and Guest a guestbook entry. In each test, names share one prefix, and
 * the tests expect a name search by that prefix to find only that test's rows. xUnit builds a new
 * instance for each test and calls Dispose afterwards, so the titles list holds only that test's
 * messages. The page expectations follow from the seeded values: studio State 0 is waiting, 1 is
 * approved and 2 is locked. For messages, ToWho 0 is site to studio, 1 is studio to site and 2 is
 * the guestbook.
 */
using System;
using System.Text.RegularExpressions;
using Site;
using Xunit;

/// Admin studio pages: dlb (studios), newshowN (one studio), ly / lyshowN (site-studio messages), wzlz (guestbook).
public class AdminStudioTests : IDisposable
{
    /// Messages made here are dated far ahead so they head the message list whatever else is in it,
    /// and are deleted after each test.
    static readonly DateTime Ahead = DateTime.Now.AddYears(50);
    /// <summary>
    /// Titles of the messages this test put in wan_LeaveWord, either through Message or added by
    /// hand after moving a row ahead; Dispose deletes by these titles.
    /// </summary>
    readonly System.Collections.Generic.List<string> titles = new System.Collections.Generic.List<string>();

    public void Dispose()
    {
        // The LeaveTime filter of ten years ahead matches only rows dated at Ahead (fifty years
        // on), so a real message that shares a title is kept; Guest rows have no LeaveTime set and
        // are not in titles, so this loop leaves them.
        foreach (var t in titles) Db.Execute("delete from wan_LeaveWord where LeaveTitle=@p0 and LeaveTime>@p1", t, DateTime.Now.AddYears(10));
    }


    /// A studio (wan_Users + wan_Practice, password "pw"); returns its wan_Users.UserID.
    static int Studio(string name, int state = 0)
    {
        // State defaults to 0, the waiting state, so the studio cannot log in on the front until
        // it is approved.
        Db.Execute("insert into wan_Users (UserName,Password,State) values (@p0,@p1,@p2)", name, Db.Hash("pw"), state);
        // The practice row takes its UserID from the user just inserted and uses the user name as
        // PracticeName, so the helpers below can look a studio up by either table.
        Db.Execute("insert into wan_Practice (UserID,PracticeName,AddressID,PracticeRealName,BankID,PracticeQQ) " +
            "select UserID,@p0,1,'张三',2,'12345' from wan_Users where UserName=@p0", name);
        // Returns the wan_Users id rather than PracticeID; tests that need the practice id call
        // PracticeId separately.
        return UserId(name);
    }

    static int UserId(string name) => Convert.ToInt32(Db.Scalar("select UserID from wan_Users where UserName=@p0", name));
    static int PracticeId(string name) => Convert.ToInt32(Db.Scalar("select PracticeID from wan_Practice where PracticeName=@p0", name));
    static int State(string name) => Convert.ToInt32(Db.Scalar("select State from wan_Users where UserName=@p0", name));
    /// <summary>
    /// Runs any scalar query and converts the single value to int; used for counts, ids and states
    /// in the asserts.
    /// </summary>
    static int Int(string sql, params object[] v) => Convert.ToInt32(Db.Scalar(sql, v));

    /// <summary>
    /// The minute offset spreads LeaveTime so that a later minute sorts nearer the top of a list
    /// ordered by time; MessageListPages relies on this. The title is recorded before the insert,
    /// so Dispose still cleans up if the insert is reached.
    /// </summary>
    int Message(string title, int toWho, int userId, int minute = 0)
    {
        titles.Add(title);
        Db.Execute("insert into wan_LeaveWord (LeaveTitle,LeaveBody,ToWho,UserID,LeaveTime) values (@p0,'内容',@p1,@p2,@p3)", title, toWho, userId, Ahead.AddMinutes(minute));
        // If titles repeat, max(LeaveID) picks the newest row with that title.
        return Convert.ToInt32(Db.Scalar("select max(LeaveID) from wan_LeaveWord where LeaveTitle=@p0", title));
    }

    /// <summary>
    /// The entry is stored with ToWho 2, which is what the guestbook page lists. It has no UserID
    /// and no LeaveTime, so it does not join the site-studio message lists.
    /// </summary>
    static int Guest(string title)
    {
        Db.Execute("insert into wan_LeaveWord (NickName,Email,QQ,LeaveTitle,LeaveBody,ToWho) values ('游客','g@example.com','888',@p0,'留言内容',2)", title);
        return Convert.ToInt32(Db.Scalar("select max(LeaveID) from wan_LeaveWord where LeaveTitle=@p0", title));
    }

    /// <summary>
    /// Finds the row holding marker and pulls out the name of its checkbox ending in $xuanze.
    /// Posting that name with "on" ticks the box; with no match, Groups[1].Value is the empty
    /// string.
    /// </summary>
    static string Box(Browser b, string marker) => Regex.Match(b.Row(marker), "name=\"([^\"]*\\$xuanze)\"").Groups[1].Value;

    /// The studio list searched by name (XChoose 2), so only studios whose name holds the text show.
    static Browser Studios(string name)
    {
        // Each call logs in a fresh admin browser, so tests do not share page state such as the
        // current filter or page.
        var b = new Browser().LoginAdmin();
        b.Get("Admin/dlb.aspx");
        // XChoose 2 searches by name. The state is not filtered here, because StudiosAreListed
        // finds both a waiting and an approved studio through it.
        b.Post("XChoose", "2", "GuanJianZi", name, "ChaXun", "查询");
        return b;
    }

    /// Logs a studio in through the login box on a front page; true when it is let in.
    static bool FrontLogin(Browser f, string name)
    {
        f.LoginStudio(name, "pw");
        // Both checks are needed: the welcome text must appear, and the URL must not be an error
        // page.
        return f.Text.Contains("欢迎您") && !f.Url.AbsolutePath.Contains("Error");
    }

    // ---- Admin/dlb.aspx ----
    [Fact]
    public void StudiosAreListedWithStateAndApprovedOrderCount()
    {
        var p = Db.Unique("dl"); string a = p + "a", c = p + "c";
        Studio(a); Studio(c, 1);
        // Two orders for studio a, one with ShengHe 1 and one with 0; the list is expected to
        // count only the first, giving 共1条.
        Db.Execute("insert into wan_Business (PracticeID,PracticeName,ShengHe,GameTask) values (@p0,@p1,1,'5天等级从1到10'),(@p0,@p1,0,'5天等级从1到10')", PracticeId(a), a);
        var b = Studios(p);
        Assert.Contains("共2条记录", b.Text);
        Assert.Contains("待审核", b.Row(a));
        // The count links to the studio's orders by PracticeID, opens in the right frame and is
        // styled red.
        Assert.Contains("newshowddN.aspx?PracticeID=" + PracticeId(a) + "' target='right'style='color:#FF0000'>共1条", b.Row(a));
        Assert.Contains("已审核", b.Row(c));
        // Studio c has no orders at all, so its row reads 无订单 instead of a count.
        Assert.Contains("无订单", b.Row(c));
    }

    [Fact]
    public void FiltersShowApprovedWaitingAndLockedStudios()
    {
        var p = Db.Unique("fl"); string w = p + "w", y = p + "y", l = p + "l";
        // One studio for each state (0, 1 and 2), so each filter below can be checked to show its
        // own state and hide the others.
        Studio(w, 0); Studio(y, 1); Studio(l, 2);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/dlb.aspx");
        // The filters are postbacks on the unsearched list. YiList shows state 1, DaiList state 0,
        // LockedList state 2, and AllList shows every state.
        b.PostBack("YiList");
        Assert.Contains("已审核代练吧", b.Text); Assert.Contains(y, b.Text); Assert.DoesNotContain(w, b.Text); Assert.DoesNotContain(l, b.Text);
        b.PostBack("DaiList");
        Assert.Contains("待审核代练吧", b.Text); Assert.Contains(w, b.Text); Assert.DoesNotContain(y, b.Text);
        b.PostBack("LockedList");
        Assert.Contains("已锁定代练吧", b.Text); Assert.Contains(l, b.Text); Assert.DoesNotContain(w, b.Text);
        b.PostBack("AllList");
        Assert.Contains(w, b.Text); Assert.Contains(y, b.Text); Assert.Contains(l, b.Text);
    }

    [Fact]
    public void SearchFindsAStudioByIdNameOrOrderNumber()
    {
        var p = Db.Unique("sq"); string a = p + "a", c = p + "c";
        Studio(a); Studio(c);
        // BGameID is set to the studio name only so that the next line can find this order's
        // BusinessID.
        Db.Execute("insert into wan_Business (PracticeID,PracticeName,ShengHe,BGameID,GameTask) values (@p0,@p1,1,@p1,'5天等级从1到10')", PracticeId(c), c);
        var order = Int("select BusinessID from wan_Business where BGameID=@p0", c);
        var b = Studios(p);
        Assert.Contains(a, b.Text); Assert.Contains(c, b.Text);
        // XChoose 1 matches the number against PracticeID, so the search finds exactly one studio.
        b.Post("XChoose", "1", "GuanJianZi", PracticeId(a).ToString(), "ChaXun", "查询");
        Assert.Contains("共1条记录", b.Text); Assert.Contains(a, b.Text);
        // XChoose 3 matches the order's BusinessID, and the result shows the studio that owns the
        // order along with its real name.
        b.Post("XChoose", "3", "GuanJianZi", order.ToString(), "ChaXun", "查询");
        Assert.Contains("共1条记录", b.Text); Assert.Contains(c, b.Text); Assert.Contains("张三", b.Text);
        foreach (var (type, keyword) in new[] { ("1", "abc"), ("1", ""), ("3", "") }) // not a number, or empty: searched as 0
        {
            // The same browser posts each bad keyword in turn; each post must give an empty list
            // with the no-record message.
            b.Post("XChoose", type, "GuanJianZi", keyword, "ChaXun", "查询");
            Assert.Contains("共0条记录", b.Text); Assert.Contains("没有代练吧记录", b.Text);
        }
    }

    [Fact]
    public void PagerWalksThroughTheList()
    {
        var p = Db.Unique("pg");
        // Two-digit suffixes 10 to 20 keep every name the same length, so no name is a substring
        // of another and Contains checks stay exact. The 11 studios give two pages, with p20 on
        // page 1 and p10 on page 2.
        for (int i = 10; i <= 20; i++) Studio(p + i);
        var b = Studios(p);
        Assert.Contains("共11条记录", b.Text); Assert.Contains("页次：1/2", b.Text);
        Assert.DoesNotContain(p + "10", b.Text);
        b.PostBack("NextPage");
        Assert.Contains("页次：2/2", b.Text); Assert.Contains(p + "10", b.Text); Assert.DoesNotContain(p + "20", b.Text);
        // FistPage is the control's name as it is; it returns to page 1.
        b.PostBack("FistPage");
        Assert.Contains("页次：1/2", b.Text);
        b.Post("FreePage", "9", "GoToPage", "GO"); // past the end: the last page
        Assert.Contains("页次：2/2", b.Text);
        // From page 2, one step back reaches page 1, where p20 is listed.
        b.PostBack("PrevPage");
        Assert.Contains(p + "20", b.Text);
    }

    [Fact]
    public void ViewOneShowsItsDetailsAndGames()
    {
        var a = Db.Unique("vw");
        var id = Studio(a);
        Db.Execute("insert into wan_PGame (PracticeID,GameName) values (@p0,'魔兽世界'),(@p0,'梦幻西游')", PracticeId(a));
        var b = Studios(a);
        // The marker wraps the name in cells, so the match is the studio's own name cell; the
        // KanZiLiao control in that row opens the detail page.
        b.PostBack(b.Target("<td>" + a + "</td>", "KanZiLiao"));
        Assert.EndsWith("/Admin/newshowN.aspx?UserID=" + id, b.Url.PathAndQuery);
        // Besides what Studio inserted, the page must show texts looked up from the practice row's
        // ids, the waiting state and both wan_PGame games.
        foreach (var s in new[] { a, "北京", "张三", "12345", "中国农业银行", "待审核", "魔兽世界", "梦幻西游" }) Assert.Contains(s, b.Text);
        // A non-numeric UserID must render no details at all, so the 用户名 label is absent.
        b.Get("Admin/newshowN.aspx?UserID=abc");
        Assert.DoesNotContain("用户名", b.Text);
    }

    [Fact]
    public void DeleteOneRemovesTheStudioAndItsLogin()
    {
        var p = Db.Unique("de"); string a = p + "a", c = p + "c";
        Studio(a); Studio(c);
        var b = Studios(p);
        // Deleting through the row's Delet control must remove both the wan_Users and the
        // wan_Practice row, while the sibling studio c stays listed.
        b.PostBack(b.Target(a, "Delet"));
        Assert.DoesNotContain(a, b.Text); Assert.Contains(c, b.Text);
        Assert.Equal(0, Int("select count(*) from wan_Users where UserName=@p0", a));
        Assert.Equal(0, Int("select count(*) from wan_Practice where PracticeName=@p0", a));
    }

    [Fact]
    public void ApprovedStudioLogsInOnTheFrontAndLockedOrUnlockedOneCannot()
    {
        var p = Db.Unique("ap"); string a = p + "a", c = p + "c";
        Studio(a); Studio(c);
        // A new studio is in state 0, and FrontLogin must report it refused.
        Assert.False(FrontLogin(new Browser(), a));
        var b = Studios(p);
        // Ticking both boxes and pressing BatchHenHe approves both studios at once, setting each
        // to state 1.
        b.Post(Box(b, a), "on", Box(b, c), "on", "BatchHenHe", "审核");
        Assert.Equal(1, State(a)); Assert.Equal(1, State(c));
        Assert.Contains("已审核", b.Row(a));
        var f = new Browser();
        Assert.True(FrontLogin(f, a));
        // A successful front login leaves a UserName cookie on the site root.
        Assert.NotNull(f.Cookies.GetCookies(Browser.Root)["UserName"]);
        // Only a is ticked, so locking moves a to state 2 and leaves c at 1; a locked studio is
        // refused at the front.
        b.Post(Box(b, a), "on", "BatchLock", "锁定");
        Assert.Equal(2, State(a)); Assert.Equal(1, State(c));
        Assert.False(FrontLogin(new Browser(), a));
        // Unlocking sets the state back to 0, not 1, so the studio is waiting again rather than
        // approved.
        b.Post(Box(b, a), "on", "BatchKaiLock", "开锁");
        Assert.Equal(0, State(a));
    }

    [Fact]
    public void BatchDeleteRemovesTheSelectedOnly()
    {
        var p = Db.Unique("bd"); string a = p + "a", c = p + "c", d = p + "d";
        Studio(a); Studio(c); Studio(d);
        var b = Studios(p);
        // Only a and c are ticked; d must survive, and the refreshed list must show just that one
        // record.
        b.Post(Box(b, a), "on", Box(b, c), "on", "BatchDele", "删除");
        Assert.Equal(0, Int("select count(*) from wan_Users where UserName in (@p0,@p1)", a, c));
        Assert.Equal(0, Int("select count(*) from wan_Practice where PracticeName in (@p0,@p1)", a, c));
        Assert.Equal(1, Int("select count(*) from wan_Users where UserName=@p0", d));
        Assert.Contains("共1条记录", b.Text);
    }

    [Fact]
    public void MessageToTheSelectedStudiosReachesTheirUserCentre()
    {
        var p = Db.Unique("ms"); string a = p + "a", c = p + "c", d = p + "d", title = p + "通知";
        // All three studios are approved so that a can log in on the front later; only a and c are
        // ticked, so d must receive nothing.
        Studio(a, 1); Studio(c, 1); Studio(d, 1);
        var b = Studios(p);
        b.Post(Box(b, a), "on", Box(b, c), "on", "biaoti", title, "zhengwen", "本月结算已完成", "Send", "发送");
        // The confirmation counts the ticked studios, here 2. Each one gets its own wan_LeaveWord
        // row with ToWho 0 and its UserID.
        Assert.Contains("群发对象为2人", b.Text);
        Assert.Equal(2, Int("select count(*) from wan_LeaveWord where LeaveTitle=@p0 and ToWho=0 and UserID in (@p1,@p2)", title, UserId(a), UserId(c)));
        Assert.Equal(0, Int("select count(*) from wan_LeaveWord where LeaveTitle=@p0 and UserID=@p1", title, UserId(d)));
        var f = new Browser();
        Assert.True(FrontLogin(f, a));
        f.Get("User/UserManage.aspx");
        // After this postback on the user centre, the studio's page must show the sent title.
        f.PostBack("shou");
        Assert.Contains(title, f.Text);
    }

    [Fact]
    public void MessageWithNoStudioSelectedIsNotSent()
    {
        var p = Db.Unique("mn"); var title = p + "无人";
        Studio(p);
        var b = Studios(p);
        // No box is ticked. The send must not report success and must write no row; with no row
        // there is nothing for Dispose to clean.
        b.Post("biaoti", title, "zhengwen", "x", "Send", "发送");
        Assert.DoesNotContain("群发信息成功", b.Text);
        Assert.Equal(0, Int("select count(*) from wan_LeaveWord where LeaveTitle=@p0", title));
    }

    // ---- permissions ----
    [Fact]
    public void PagesNeedALoginAndTheirPermission()
    {
        foreach (var page in new[] { "Admin/dlb.aspx", "Admin/ly.aspx", "Admin/wzlz.aspx", "Admin/lyshowN.aspx?LeaveID=1", "Admin/newshowN.aspx?UserID=1" })
        {
            var anon = new Browser();
            anon.Get(page);
            // All five pages, including the two detail pages with ids, answer an anonymous visit
            // with a script that sends the top frame to Login.aspx.
            Assert.Contains("top.location='Login.aspx'", anon.Html);
        }
        var name = Db.Unique("ad");
        // The admin's role holds only the RoleNo ',1000,'. With this admin logged in, each of the
        // three list pages below must redirect to Error.aspx.
        Db.Execute("insert into wan_Role (RoleName,RoleNo) values (@p0,',1000,')", name);
        Db.Execute("insert into wan_Admin (UserName,Password,RoleID) select @p0,@p1,RoleID from wan_Role where RoleName=@p0", name, Db.Hash("pw"));
        var b = new Browser().LoginAdmin(name, "pw");
        foreach (var page in new[] { "Admin/dlb.aspx", "Admin/ly.aspx", "Admin/wzlz.aspx" })
        {
            b.Get(page);
            Assert.EndsWith("/Admin/Error.aspx", b.Url.AbsolutePath);
        }
    }

    // ---- Admin/ly.aspx and Admin/lyshowN.aspx ----
    [Fact]
    public void MessageAStudioSendsShowsInTheListAsUnreadAndUnreplied()
    {
        var a = Db.Unique("ls"); var title = a + "问题";
        Studio(a, 1);
        var f = new Browser();
        Assert.True(FrontLogin(f, a));
        f.Get("User/UserManageSend.aspx");
        // The studio sends from its own page, so the row is written by the site with ToWho 1 and
        // the studio's UserID, not by the test.
        f.Post("Title", title, "xinxi", "什么时候结算？", "gonggao", "发送信息");
        Assert.Equal(1, Int("select count(*) from wan_LeaveWord where LeaveTitle=@p0 and ToWho=1 and UserID=@p1", title, UserId(a)));
        // The title is added by hand, since Message was not used. The row is then moved to Ahead,
        // which both puts it on the first page of the list and lets Dispose's date filter delete
        // it.
        titles.Add(title);
        Db.Execute("update wan_LeaveWord set LeaveTime=@p1 where LeaveTitle=@p0", title, Ahead); // to the head of the list
        var b = new Browser().LoginAdmin();
        b.Get("Admin/ly.aspx");
        Assert.Contains("留言管理首页", b.Text);
        var row = b.Row(title);
        // In the row, 代练吧 is the sender type, NO shows it unread and 否 shows it unreplied.
        Assert.Contains("代练吧", row); Assert.Contains(">NO<", row); Assert.Contains(">否<", row);
        Assert.Contains("lyshowN.aspx?LeaveID=" + Int("select LeaveID from wan_LeaveWord where LeaveTitle=@p0", title), row);
    }

    [Fact]
    public void ListFiltersUnreadUnrepliedAndSentToStudios()
    {
        var a = Db.Unique("lf");
        var id = Studio(a);
        var practice = PracticeId(a);
        // The studio name is wrapped in angle brackets so the list must HTML-encode it; the check
        // is on the sent row below.
        Db.Execute("update wan_Practice set PracticeName=@p0 where PracticeID=@p1", "<<" + a + ">>", practice);
        string unread = a + "未读", read = a + "已读", replied = a + "已回", sent = a + "发出";
        Message(unread, 1, id); Message(read, 1, id); Message(replied, 1, id); Message(sent, 0, id);
        // The read message gets State 1 and the replied one gets State 1 plus IsReply 1, so each
        // filter has one message it must hide.
        Db.Execute("update wan_LeaveWord set State=1 where LeaveTitle in (@p0,@p1)", read, replied);
        Db.Execute("update wan_LeaveWord set IsReply=1 where LeaveTitle=@p0", replied);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/ly.aspx");
        b.PostBack("WeiDu");
        // WeiDu lists only unread studio messages, so neither the read message nor the site-sent
        // one appears.
        Assert.Contains("网站未读留言", b.Text); Assert.Contains(unread, b.Text); Assert.DoesNotContain(read, b.Text); Assert.DoesNotContain(sent, b.Text);
        b.PostBack("WeiHuiFu");
        // WeiHuiFu lists studio messages not yet replied, read or not, so unread and read show but
        // replied and sent do not.
        Assert.Contains(unread, b.Text); Assert.Contains(read, b.Text); Assert.DoesNotContain(replied, b.Text); Assert.DoesNotContain(sent, b.Text);
        b.PostBack("LinkButton1");
        // LinkButton1 lists what the site sent to studios (ToWho 0), and the studio messages drop
        // out.
        Assert.Contains(sent, b.Text); Assert.DoesNotContain(unread, b.Text);
        // A sent row links to the studio's front page by PracticeID.
        Assert.Contains("../DLPage.aspx?ID=" + practice, b.Row(sent));
        Assert.Contains("&lt;&lt;" + a + "&gt;&gt;", b.Row(sent)); // the studio's name is shown as text
    }

    [Fact]
    public void DeleteOneAndTheSelectedMessages()
    {
        var p = Db.Unique("ld"); string m1 = p + "1", m2 = p + "2", m3 = p + "3";
        // UserID 0 ties these messages to no studio; they are still listed, since they head the
        // list by date.
        Message(m1, 0, 0); Message(m2, 0, 0); Message(m3, 0, 0);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/ly.aspx");
        // The single delete goes through m1's row control, and the two batch-ticked rows follow.
        // The like check then proves all three are gone.
        b.PostBack(b.Target(m1, "Delet"));
        Assert.DoesNotContain(m1, b.Text);
        b.Post(Box(b, m2), "on", Box(b, m3), "on", "BatchDele", "删除所选留言");
        Assert.Equal(0, Int("select count(*) from wan_LeaveWord where LeaveTitle like @p0", p + "%"));
    }

    [Fact]
    public void MessagesToADeletedStudioStillList()
    {
        var a = Db.Unique("lx"); var title = a + "旧信";
        Message(title, 0, Studio(a));
        var b = Studios(a);
        // The studio is deleted but its message stays, dated ahead so it is on the first page of
        // the message list.
        b.PostBack(b.Target("<td>" + a + "</td>", "Delet"));
        b.Get("Admin/ly.aspx");
        // Both the list row and the detail page show 查无此人 in place of the missing studio.
        Assert.Contains("查无此人", b.Row(title));
        b.Get("Admin/lyshowN.aspx?LeaveID=" + Int("select LeaveID from wan_LeaveWord where LeaveTitle=@p0", title));
        Assert.Contains("查无此人", b.Text);
    }

    [Fact]
    public void MessageListPages()
    {
        var p = Db.Unique("lp");
        // Minute offsets 10 to 20 make p20 the newest, so it heads page 1 and p10 falls to page 2.
        for (int i = 10; i <= 20; i++) Message(p + i, 0, 0, i);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/ly.aspx");
        Assert.Contains(p + "20", b.Text); Assert.DoesNotContain(p + "10", b.Text);
        b.PostBack("NextPage");
        Assert.Contains(p + "10", b.Text); Assert.DoesNotContain(p + "20", b.Text);
        // FreePage 1 with GO jumps straight back to the first page.
        b.Post("FreePage", "1", "GoToPage", "GO");
        Assert.Contains(p + "20", b.Text);
    }

    [Fact]
    public void OpeningAStudioMessageMarksItReadAndTheReplyIsSaved()
    {
        var a = Db.Unique("rp"); var title = a + "问题";
        // ToWho 1 makes this a message from an approved studio to the site, which is the only kind
        // the admin can reply to.
        var id = Message(title, 1, Studio(a, 1));
        var b = new Browser().LoginAdmin();
        b.Get("Admin/lyshowN.aspx?LeaveID=" + id);
        Assert.Contains(title, b.Text); Assert.Contains("代练吧", b.Text);
        // Merely opening the detail page marks the studio's message read, setting State to 1.
        Assert.Equal(1, Int("select State from wan_LeaveWord where LeaveID=@p0", id));
        // The field names are resolved through b.Name rather than written out; posting them saves
        // the reply.
        b.Post(b.Name("huifu"), "已收到，月底结算。", b.Name("queding"), "回复");
        Assert.Contains("回复成功", b.Text);
        // The reply must set IsReply and ReplyContent and stamp a ReplyTime.
        var row = Db.Table("select IsReply,ReplyContent,ReplyTime from wan_LeaveWord where LeaveID=@p0", id).Rows[0];
        Assert.Equal(1, Convert.ToInt32(row["IsReply"])); Assert.Equal("已收到，月底结算。", row["ReplyContent"]); Assert.NotEqual(DBNull.Value, row["ReplyTime"]);
        b.Get("Admin/lyshowN.aspx?LeaveID=" + id); // replied: no second reply
        // Once replied, the reply button renders disabled on the next visit.
        Assert.Matches("<input[^>]*queding[^>]*disabled", b.Html);
        var f = new Browser();
        Assert.True(FrontLogin(f, a));
        // The studio sees the reply on its own message page, keyed by the same LeaveID.
        f.Get("User/UserManageShow.aspx?id=" + id);
        Assert.Contains("已收到，月底结算。", f.Html);
    }

    [Fact]
    public void MessageToAStudioCannotBeRepliedAndBadIdsAreRefused()
    {
        var a = Db.Unique("rn"); var title = a + "通知";
        // ToWho 0 is a site-to-studio message, so the admin page shows it as sent by 网站客服 and
        // offers no reply.
        var id = Message(title, 0, Studio(a));
        Db.Execute("update wan_Practice set PracticeName=@p0 where PracticeName=@p1", "<<" + a + ">>", a);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/lyshowN.aspx?LeaveID=" + id);
        Assert.Contains("&lt;&lt;" + a + "&gt;&gt;", b.Html); Assert.Contains("网站客服", b.Text);
        Assert.Matches("<input[^>]*queding[^>]*disabled", b.Html);
        // Viewing from the admin side must not change State, because only the studio reads this
        // message.
        Assert.Equal(0, Int("select State from wan_LeaveWord where LeaveID=@p0", id)); // the studio has not read it
        // A missing, empty or non-numeric LeaveID must each give the error text instead of a
        // message.
        foreach (var q in new[] { "", "?LeaveID=", "?LeaveID=abc" })
        {
            b.Get("Admin/lyshowN.aspx" + q);
            Assert.Contains("您操作错误", b.Text);
        }
    }

    // ---- Admin/wzlz.aspx ----
    [Fact]
    public void GuestbookListsEntriesAndShowsOneById()
    {
        var p = Db.Unique("gb"); string a = p + "a", c = p + "c";
        Guest(a); var id = Guest(c);
        // A ToWho 1 site message that shares the prefix must not appear, because the guestbook
        // lists only ToWho 2 entries.
        Message(p + "站内", 1, 0); // an internal message is not a guestbook entry
        var b = new Browser().LoginAdmin();
        b.Get("Admin/wzlz.aspx");
        Assert.Contains(a, b.Text); Assert.Contains(c, b.Text); Assert.DoesNotContain(p + "站内", b.Text);
        // With ?id= the page loads that entry into its form fields, as the input values checked
        // next show.
        b.Get("Admin/wzlz.aspx?id=" + id);
        Assert.Contains("留言内容", b.Text);
        Assert.Equal(c, Browser.Attr(Regex.Match(b.Html, "<input[^>]*name=\"txtLeaveTitle\"[^>]*>").Value, "value"));
        Assert.Equal("888", Browser.Attr(Regex.Match(b.Html, "<input[^>]*name=\"txtQQ\"[^>]*>").Value, "value"));
    }

    [Fact]
    public void GuestbookReplyIsSaved()
    {
        var t = Db.Unique("gr");
        var id = Guest(t);
        var other = Guest(t + "他");
        var b = new Browser().LoginAdmin();
        b.Get("Admin/wzlz.aspx");
        // The reply button stays disabled until an entry is opened through its edit control.
        Assert.Matches("<input[^>]*name=\"btnEdit\"[^>]*disabled", b.Html);
        b.PostBack(b.Target("wzlz.aspx?id=" + id + "'", "editBtn"));
        // A second admin session opens a different entry before b replies. The reply must still
        // land on the entry b opened, and other stays unreplied.
        var second = new Browser().LoginAdmin(); // meanwhile another admin opens another entry
        second.Get("Admin/wzlz.aspx");
        second.PostBack(second.Target("wzlz.aspx?id=" + other + "'", "editBtn"));
        b.Post("txtReplyContent", "谢谢您的支持", "btnEdit", "回复");
        Assert.Contains("回复信息成功", b.Html);
        var row = Db.Table("select IsReply,ReplyContent,ReplyUserID from wan_LeaveWord where LeaveID=@p0", id).Rows[0];
        Assert.Equal(1, Convert.ToInt32(row["IsReply"])); Assert.Equal("谢谢您的支持", row["ReplyContent"]);
        // ReplyUserID is expected to be 1 for the admin that LoginAdmin() signs in.
        Assert.Equal(1, Convert.ToInt32(row["ReplyUserID"]));
        Assert.Equal(0, Int("select IsReply from wan_LeaveWord where LeaveID=@p0", other));
    }

    [Fact]
    public void GuestbookDeletesOneAndTheSelected()
    {
        var p = Db.Unique("gd");
        int a = Guest(p + "a"), c = Guest(p + "c"), d = Guest(p + "d");
        var b = new Browser().LoginAdmin();
        b.Get("Admin/wzlz.aspx");
        // The batch delete button's markup must call slcNo_click; the test's direct post below
        // does not run that script.
        Assert.Contains("return slcNo_click();", Regex.Match(b.Html, "<input[^>]*name=\"btnDelete\"[^>]*>").Value);
        b.PostBack(b.Target("wzlz.aspx?id=" + a + "'", "deleteBtn"));
        Assert.Contains("数据删除成功", b.Html);
        Assert.Equal(0, Int("select count(*) from wan_LeaveWord where LeaveID=@p0", a));
        // The selected ids are posted as one comma-joined checkboxname value.
        b.Post("checkboxname", c + "," + d, "btnDelete", "删除所选");
        Assert.Equal(0, Int("select count(*) from wan_LeaveWord where LeaveTitle like @p0", p + "%"));
    }

    [Fact]
    public void GuestbookPages()
    {
        var p = Db.Unique("gp");
        for (int i = 10; i <= 20; i++) Guest(p + i);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/wzlz.aspx");
        Assert.Contains(p + "20", b.Text); Assert.DoesNotContain(p + "10", b.Text);
        b.PostBack("lnkNext");
        Assert.Contains("第2页", b.Text); Assert.Contains(p + "10", b.Text);
        // The total counts every ToWho 2 row in the table, not just this test's 11, because
        // earlier entries are not removed.
        Assert.Contains("共" + Int("select count(*) from wan_LeaveWord where ToWho=2") + "条", b.Text);
        b.PostBack("lnkFirst");
        Assert.Contains("第1页", b.Text);
        b.Post("txtGoPage", "2", "btnGO", "GO");
        Assert.Contains("第2页", b.Text);
        // An empty page number leaves the page unchanged at 2.
        b.Post("txtGoPage", "", "btnGO", "GO"); // empty: stays
        Assert.Contains("第2页", b.Text);
        // A non-numeric page number also leaves the page unchanged.
        b.Post("txtGoPage", "二", "btnGO", "GO"); // no number: stays
        Assert.Contains("第2页", b.Text);
    }
}
