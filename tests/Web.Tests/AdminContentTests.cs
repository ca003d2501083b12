using System;
using System.Globalization;
using System.Text.RegularExpressions;
using Site;
using Xunit;

/// <summary>
/// Admin pages for site notices, work news, helps and games (issue 9): adding, the paged lists with
/// edit and delete, the games' share of views, and what the front pages then show.
/// </summary>
public class AdminContentTests
{
    // One list page: its grid, the table behind it, and the edit fields (for games the "body" is the rank).
    public class ListPage
    {
        public string Page, Grid, Table, Id, TitleCol, BodyCol, TitleBox, BodyBox;
        public override string ToString() => Page;
    }

    static readonly ListPage Notices = new ListPage { Page = "NoticeManageX", Grid = "grvNotice", Table = "wan_Notice", Id = "NoticeID", TitleCol = "NoticeTitle", BodyCol = "NoticeBody", TitleBox = "txtNoticeTitle", BodyBox = "editNoticeBody" };
    static readonly ListPage News = new ListPage { Page = "hydt", Grid = "grvMoveMent", Table = "wan_MoveMent", Id = "MoveMentID", TitleCol = "MoveMentTitle", BodyCol = "MoveMentBody", TitleBox = "txtMoveMentTitle", BodyBox = "editMoveMentBody" };
    static readonly ListPage Helps = new ListPage { Page = "cjwt", Grid = "grvHelp", Table = "wan_Help", Id = "HelpID", TitleCol = "HelpTitle", BodyCol = "HelpBody", TitleBox = "txtHelpTitle", BodyBox = "editHelpBody" };
    static readonly ListPage Games = new ListPage { Page = "ml", Grid = "grvGame", Table = "wan_Game", Id = "GameID", TitleCol = "GameName", BodyCol = "GameRank", TitleBox = "txtGameName", BodyBox = "txtGameRank" };

    public static TheoryData<ListPage> ListPages => new TheoryData<ListPage> { Notices, News, Helps, Games };

    static int Insert(ListPage p, string title)
    {
        Db.Execute("insert into " + p.Table + " (" + p.TitleCol + "," + p.BodyCol + ") values (@p0,@p1)", title, p == Games ? (object)30 : "<p>正文</p>");
        return Convert.ToInt32(Db.Scalar("select max(" + p.Id + ") from " + p.Table + " where " + p.TitleCol + "=@p0", title));
    }

    static int Count(ListPage p, int id) => Convert.ToInt32(Db.Scalar("select count(*) from " + p.Table + " where " + p.Id + "=@p0", id));

    static string Alert(Browser b) => Regex.Match(b.Html, "alert\\('([^']*)'\\);</script>").Groups[1].Value;

    static string PageLabel(Browser b) => Regex.Match(b.Html, "<span id=\"labCurrentIndex\">([^<]*)</span>").Groups[1].Value;

    // The postback target of a row's link button (editBtn / deleteBtn); the list is newest first except
    // games (oldest first), so a new row is on the first or on the last page.
    static string RowButton(Browser b, ListPage p, int id, string button)
    {
        foreach (var pager in new[] { "btnLast", "btnPrev", null })
        {
            var row = Regex.Match(b.Html, "<tr[^>]*>(?:(?!</tr>).)*name=\"checkboxname\" value=\"" + id + "\"(?:(?!</tr>).)*</tr>", RegexOptions.Singleline);
            if (row.Success) return Regex.Match(row.Value, "__doPostBack\\(&#39;([^&]*\\$" + button + ")&#39;").Groups[1].Value;
            if (pager != null) b.PostBack(pager);
        }
        throw new InvalidOperationException("row " + id + " not on " + p.Page);
    }

    [Fact]
    public void AddNoticeSavesItAndTheFrontPagesShowIt()
    {
        var b = new Browser().LoginAdmin();
        var title = Db.Unique("公告");
        b.Get("Admin/AddNoticeX.aspx");
        b.Post("txtNoticeTitle", title, "editNoticeBody", "<p>停机维护 & 通知</p>", "btnAddNotice", "添加公告");
        Assert.Equal("数据添加成功！", Alert(b));
        Assert.Equal("", Browser.Attr(Regex.Match(b.Html, "<input[^>]*name=\"txtNoticeTitle\"[^>]*>").Value, "value") ?? "");
        var row = Db.Table("select NoticeID, NoticeBody, UserID from wan_Notice where NoticeTitle=@p0", title).Rows[0];
        Assert.Equal("<p>停机维护 & 通知</p>", row["NoticeBody"]);
        Assert.Equal(1, Convert.ToInt32(Db.Scalar("select count(*) from wan_Admin where UserID=@p0 and UserName='admin'", row["UserID"])));
        var front = new Browser();
        front.Get("AllNotice.aspx");
        Assert.Contains(title, front.Text);
        front.Get("Notice.aspx?NoticeID=" + row["NoticeID"]);
        Assert.Contains(title, front.Text);
        Assert.Contains("停机维护 & 通知", front.Text);
    }

    [Fact]
    public void AddWorkNewsSavesItAndTheFrontPagesShowIt()
    {
        var b = new Browser().LoginAdmin();
        var title = Db.Unique("动态");
        b.Get("Admin/AddMoveMentX.aspx");
        b.Post("txtMoveMentTitle", title, "editMoveMentBody", "<b>本周完成订单</b>", "btnAddHelp", "添加动态");
        Assert.Equal("数据添加成功！", Alert(b));
        var id = Db.Scalar("select MoveMentID from wan_MoveMent where MoveMentTitle=@p0 and MoveMentBody='<b>本周完成订单</b>'", title);
        var front = new Browser();
        front.Get("AllMoveMent.aspx");
        Assert.Contains(title, front.Text);
        front.Get("MoveMent.aspx?id=" + id);
        Assert.Contains("本周完成订单", front.Text);
    }

    [Fact]
    public void AddHelpSavesItsAudienceAndTheFrontPagesShowIt()
    {
        var b = new Browser().LoginAdmin();
        var forAll = Db.Unique("帮助");
        var forStudios = Db.Unique("工作室帮助");
        b.Get("Admin/AddHelp.aspx");
        b.Post("dllTo", b.Option("dllTo", "网站用户"), "txtHelpTitle", forAll, "editHelpBody", "如何下单", "btnAddHelp", "添加帮助");
        Assert.Equal("数据添加成功！", Alert(b));
        b.Post("dllTo", b.Option("dllTo", "代练工作室"), "txtHelpTitle", forStudios, "editHelpBody", "如何接单", "btnAddHelp", "添加帮助");
        Assert.Equal("数据添加成功！", Alert(b));
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select ToWho from wan_Help where HelpTitle=@p0", forAll)));
        Assert.Equal(1, Convert.ToInt32(Db.Scalar("select ToWho from wan_Help where HelpTitle=@p0", forStudios)));
        var front = new Browser();
        front.Get("AllQuestion.aspx");
        Assert.Contains(forAll, front.Text);
        front.Get("Question.aspx?id=" + Db.Scalar("select HelpID from wan_Help where HelpTitle=@p0", forAll));
        Assert.Contains("如何下单", front.Text);
    }

    [Fact]
    public void AddGameSavesItAndTheOrderPageOffersIt()
    {
        var b = new Browser().LoginAdmin();
        var name = Db.Unique("游戏");
        b.Get("Admin/AddGameX.aspx");
        b.Post("txtGameName", name, "txtGameRank", "70", "btnSave", "添加游戏");
        Assert.Equal("代练游戏添加成功！", Alert(b));
        var row = Db.Table("select GameID, GameRank, GameNum from wan_Game where GameName=@p0", name).Rows[0];
        Assert.Equal(70, Convert.ToInt32(row["GameRank"]));
        Assert.Equal(0, Convert.ToInt32(row["GameNum"]));
        Db.Execute("insert into wan_Game (GameName, GameRank) values (@p0, 1)", Db.Unique("游戏")); // the order page needs two games
        var front = new Browser();
        front.Get("Order.aspx");
        Assert.Contains("<option value=\"" + row["GameID"] + "\">" + name + "</option>", front.Html.Replace(" selected=\"selected\"", ""));
    }

    [Fact]
    public void AddGameRefusesEmptyFieldsAndAWrongRank()
    {
        var b = new Browser().LoginAdmin();
        var name = Db.Unique("游戏");
        b.Get("Admin/AddGameX.aspx");
        b.Post("txtGameName", "", "txtGameRank", "10", "btnSave", "添加游戏");
        Assert.Equal("代练游戏名称不能为空！", Alert(b));
        b.Post("txtGameName", name, "txtGameRank", "", "btnSave", "添加游戏");
        Assert.Equal("代练游戏最高级别不能为空！", Alert(b));
        b.Post("txtGameName", name, "txtGameRank", "十", "btnSave", "添加游戏");
        Assert.Equal("代练游戏添加失败！", Alert(b));
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wan_Game where GameName=@p0", name)));
    }

    [Fact]
    public void AddWorkNewsRefusesAnEmptyTitle()
    {
        var b = new Browser().LoginAdmin();
        var body = Db.Unique("无标题");
        b.Get("Admin/AddMoveMentX.aspx");
        b.Post("txtMoveMentTitle", "", "editMoveMentBody", body, "btnAddHelp", "添加动态");
        Assert.Equal("标题不能为空！", Alert(b));
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wan_MoveMent where MoveMentBody=@p0", body)));
    }

    [Theory, MemberData(nameof(ListPages))]
    public void ListIsPagedTenRowsAPage(ListPage p)
    {
        var prefix = Db.Unique("页");
        for (int i = 0; i < 11; i++) Insert(p, prefix + i);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/" + p.Page + ".aspx");
        Assert.StartsWith("第1页,共" + Db.Scalar("select count(*) from " + p.Table) + "条/", PageLabel(b)); // every row, not those of the page
        var pages = int.Parse(Regex.Match(PageLabel(b), "/(\\d+)页").Groups[1].Value);
        Assert.True(pages >= 2);
        b.PostBack("btnNext");
        Assert.StartsWith("第2页", PageLabel(b));
        b.PostBack("btnLast");
        Assert.StartsWith("第" + pages + "页", PageLabel(b));
        b.Post("txtGoPage", "1", "btnGO", "GO");
        Assert.StartsWith("第1页", PageLabel(b));
        b.Post("txtGoPage", (pages + 1).ToString(), "btnGO", "GO");
        Assert.StartsWith("第1页", PageLabel(b)); // a page past the end leaves the page as it was
        b.PostBack("btnNext");
        b.Post("txtGoPage", "二", "btnGO", "GO");
        Assert.StartsWith("第2页", PageLabel(b)); // and so does text that is no number
        Db.Execute("delete from " + p.Table + " where " + p.TitleCol + " like @p0", prefix + "%");
    }

    [Theory, MemberData(nameof(ListPages))]
    public void EditLoadsARowAndSavesIt(ListPage p)
    {
        var title = Db.Unique("改");
        var id = Insert(p, title);
        var other = Insert(p, Db.Unique("他"));
        var b = new Browser().LoginAdmin();
        b.Get("Admin/" + p.Page + ".aspx");
        Assert.Contains("disabled", Regex.Match(b.Html, "<input[^>]*name=\"btnEdit\"[^>]*>").Value);
        b.PostBack(RowButton(b, p, id, "editBtn"));
        var second = new Browser().LoginAdmin(); // meanwhile another admin opens another row
        second.Get("Admin/" + p.Page + ".aspx");
        second.PostBack(RowButton(second, p, other, "editBtn"));
        Assert.Equal(title, b.Form()[p.TitleBox]);
        Assert.Equal(p == Games ? "30" : "<p>正文</p>", b.Form()[p.BodyBox]);
        Assert.DoesNotContain("disabled", Regex.Match(b.Html, "<input[^>]*name=\"btnEdit\"[^>]*>").Value);
        b.Post(p.TitleBox, title + "新", p.BodyBox, p == Games ? "99" : "<p>新正文</p>", "btnEdit", "保存修改");
        Assert.Equal("数据修改成功！", Alert(b));
        var row = Db.Table("select " + p.TitleCol + "," + p.BodyCol + " from " + p.Table + " where " + p.Id + "=@p0", id).Rows[0];
        Assert.Equal(title + "新", row[0]);
        Assert.Equal(p == Games ? "99" : "<p>新正文</p>", row[1].ToString());
        Assert.StartsWith("他", Db.Scalar("select " + p.TitleCol + " from " + p.Table + " where " + p.Id + "=@p0", other).ToString());
    }

    [Theory, MemberData(nameof(ListPages))]
    public void DeleteOneRemovesOnlyThatRow(ListPage p)
    {
        var keep = Insert(p, Db.Unique("留"));
        var a = Insert(p, Db.Unique("删"));
        var b = new Browser().LoginAdmin();
        b.Get("Admin/" + p.Page + ".aspx");
        var target = RowButton(b, p, a, "deleteBtn");
        Assert.Contains("return confirm(", Regex.Match(b.Html, "<a[^>]*" + Regex.Escape(target.Replace("$", "_")) + "[^>]*>").Value);
        b.PostBack(target);
        Assert.Equal("数据删除成功！", Alert(b));
        Assert.Equal(0, Count(p, a));
        Assert.Equal(1, Count(p, keep));
    }

    [Theory, MemberData(nameof(ListPages))]
    public void DeleteSelectedRemovesTheCheckedRows(ListPage p)
    {
        var a = Insert(p, Db.Unique("选"));
        var c = Insert(p, Db.Unique("选"));
        var keep = Insert(p, Db.Unique("留"));
        var b = new Browser().LoginAdmin();
        b.Get("Admin/" + p.Page + ".aspx");
        Assert.Equal("return slcNo_click();", Browser.Attr(Regex.Match(b.Html, "<input[^>]*name=\"btnDelete\"[^>]*>").Value, "onclick"));
        // Two checked boxes of one name reach the server as one comma-joined value.
        b.Post("checkboxname", a + "," + c, "btnDelete", "删除所选");
        Assert.Equal("数据删除成功！", Alert(b));
        Assert.Equal(0, Count(p, a) + Count(p, c));
        Assert.Equal(1, Count(p, keep));
    }

    [Fact]
    public void GameEditRefusesEmptyFieldsAndCancelClearsThem()
    {
        var name = Db.Unique("游戏");
        var id = Insert(Games, name);
        var b = new Browser().LoginAdmin();
        b.Get("Admin/ml.aspx");
        b.PostBack(RowButton(b, Games, id, "editBtn"));
        b.Post("txtGameName", "", "btnEdit", "保存修改");
        Assert.Equal("游戏名称不能为空！", Alert(b));
        b.Post("txtGameName", name, "txtGameRank", "", "btnEdit", "保存修改");
        Assert.Equal("游戏级别不能为空！", Alert(b));
        Assert.Equal(30, Convert.ToInt32(Db.Scalar("select GameRank from wan_Game where GameID=@p0", id)));
        b.Post("txtGameName", name, "txtGameRank", "5", "btnCancle", "取消");
        Assert.Equal("", b.Form()["txtGameName"]);
        Assert.Contains("disabled", Regex.Match(b.Html, "<input[^>]*name=\"btnEdit\"[^>]*>").Value);
    }

    [Fact]
    public void GameStatisticsShowEachGamesShareOfViews()
    {
        var busy = Db.Unique("热门");
        var quiet = Db.Unique("冷门");
        Db.Execute("insert into wan_Game (GameName, GameRank, GameNum) values (@p0, 10, 3), (@p1, 10, 1)", busy, quiet);
        var sum = Convert.ToDouble(Db.Scalar("select sum(GameNum) from wan_Game"));
        var b = new Browser().LoginAdmin();
        b.Get("Admin/game.aspx");
        var zh = new CultureInfo("zh-CN");
        foreach (var game in new[] { Tuple.Create(busy, 3.0), Tuple.Create(quiet, 1.0) })
        {
            var share = (game.Item2 / sum).ToString("p", zh);
            var row = Regex.Match(b.Html, "<tr>\\s*<td[^>]*>" + game.Item1 + "</td>(?:(?!</tr>).)*</tr>", RegexOptions.Singleline).Value;
            Assert.Contains("width:" + share + "\"", row);
            Assert.Contains(">" + share + "</span>", row);
        }
    }

    [Fact]
    public void PagesNeedALoginAndTheListsTheirPermission()
    {
        var visitor = new Browser();
        foreach (var page in new[] { "NoticeManageX", "hydt", "cjwt", "ml", "game", "AddNoticeX", "AddMoveMentX", "AddHelp", "AddGameX" })
        {
            visitor.Get("Admin/" + page + ".aspx");
            Assert.Contains("top.location='Login.aspx'", visitor.Html);
            Assert.DoesNotContain("name=\"checkboxname\"", visitor.Html);
        }
        var title = Db.Unique("公告");
        visitor.Get("Admin/AddNoticeX.aspx");
        visitor.Post("txtNoticeTitle", title, "editNoticeBody", "x", "btnAddNotice", "添加公告");
        Assert.Equal("数据添加失败！", Alert(visitor));
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wan_Notice where NoticeTitle=@p0", title)));

        // An admin whose group holds only page 1000 may add, but not open the lists or the statistics.
        var name = Db.Unique("a");
        Db.Execute("insert into wan_Role (RoleName, RoleNo) values (@p0, ',1000,')", name);
        Db.Execute("insert into wan_Admin (UserName, Password, RoleID) select @p0, Password, (select max(RoleID) from wan_Role where RoleName=@p0) from wan_Admin where UserName='admin'", name);
        var b = new Browser().LoginAdmin(name, "admin");
        foreach (var page in new[] { "NoticeManageX", "hydt", "cjwt", "ml", "game" })
        {
            b.Get("Admin/" + page + ".aspx");
            Assert.EndsWith("/Admin/Error.aspx", b.Url.AbsolutePath);
        }
        b.Get("Admin/AddGameX.aspx");
        Assert.Contains("txtGameName", b.Html);
    }
}
