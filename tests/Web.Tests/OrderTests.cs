/*
 * Drives the running site through Browser the way customers, studios and an admin would, then
 * checks what the pages wrote with direct Db queries. Each test makes its own games and names from
 * Db.Unique values, so its assertions find only its own rows in the shared database. Order and
 * register tests post a complete valid form through PostOrder or PostRegister and override only
 * the fields under test. A redirect to Msg.aspx?ErrorUrl=4 counts as success, while another
 * ErrorUrl number or staying on the page counts as refusal. Payment tests rebuild the gateway
 * signatures with Md5 from seeded wan_OnlinePay rows 1 and 2 and compare them with what the pages
 * send or accept.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Net.Http;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using Site;
using Xunit;

// Order.aspx, Register.aspx, Alipay.aspx, Receive.aspx and NetPayWangYin.aspx.
// The payment tests read the seeded gateway rows wan_OnlinePay 1 and 2: classes that change those rows
// belong in the same collection so they do not run at the same time.
[Collection("wan_OnlinePay")]
public class OrderTests
{
    /// <summary>
    /// Naming-container prefix of the server controls on Register, Alipay and NetPayWangYin;
    /// Order.aspx fields are posted under their bare names.
    /// </summary>
    const string C = "ctl00$CenterContent$";

    static int MakeGame(string name)
    {
        // Inserts with only a name and reads the id back by that name, so the lookup needs the
        // name to match just this row; every caller passes a Db.Unique value.
        Db.Execute("insert into wan_Game (GameName) values (@p0)", name);
        return Convert.ToInt32(Db.Scalar("select GameID from wan_Game where GameName=@p0", name));
    }

    static DataRow Order(string account)
    {
        var t = Db.Table("select * from wan_Business where BGameID=@p0", account);
        // Null covers both no row and more than one row, so Assert.Null after refused posts shows
        // nothing was saved under that account.
        return t.Rows.Count == 1 ? t.Rows[0] : null;
    }

    // Fills the order form with good values; the caller names the fields it wants otherwise.
    static void PostOrder(Browser b, string account, params string[] more)
    {
        // Flat name/value pairs: even positions hold field names and odd ones their values.
        // rbtModeTime is not posted at all, and txtPhone is posted empty.
        var fields = new List<string> { "txtGameMessage", "电信一区 剑士", "txtBGameID", account, "txtDay", "5",
            "txtStart", "10", "txtEnd", "60", "txtDelayTime", "2", "datex1$hidd", "2026-03-05", "txtQQ", "123456",
            "txtMobile", "13800138000", "txtPhone", "", "txtPracticeName", "某工作室", "txtPracticeID", "7",
            "txtPay", "150", "rbtCard", "顾客提供", "txtAgreemet", "按时完成", "btnUpLoad", "提交订单" };
        // Overrides go after the defaults, so a field named in more appears twice; the tests
        // expect the page to use the value from more.
        fields.AddRange(more);
        b.Post(fields.ToArray());
    }

    [Fact]
    public void CustomerPlacesTwoOrdersForTheGamesShown()
    {
        MakeGame(Db.Unique("单A"));
        int g2 = MakeGame(Db.Unique("单B"));
        var b = new Browser();
        b.Get("Order.aspx");
        int shown = int.Parse(b.Form()["ddlGame"]); // the page preselects the second game in the list
        string first = Db.Unique("acc"), second = Db.Unique("acc");
        PostOrder(b, first);
        // The same ErrorUrl=4 redirect also marks a finished registration further down.
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=4", b.Url.PathAndQuery);
        var o = Order(first);
        // The saved GameID must be the option the form was left on, not a game picked by the test.
        Assert.Equal(shown, Convert.ToInt32(o["GameID"]));
        // GameTask is built from the defaults txtDay 5, txtStart 10 and txtEnd 60.
        Assert.Equal("5天等级从10到60", o["GameTask"].ToString());
        Assert.Equal(2, Convert.ToInt32(o["DelayTime"]));
        // GameStart comes from the date picker's hidden field datex1$hidd.
        Assert.Equal(new DateTime(2026, 3, 5), Convert.ToDateTime(o["GameStart"]));
        // rbtModeTime was not posted, and 全天 is what gets stored then.
        Assert.Equal("全天", o["ModeTime"]);
        Assert.Equal("顾客提供", o["Card"]);
        Assert.Equal(7, Convert.ToInt32(o["PracticeID"]));
        Assert.Equal(150m, Convert.ToDecimal(o["Pay"]));
        Assert.Equal(0, Convert.ToInt32(o["ShengHe"]));

        // Reloads Order.aspx because the first post left the browser on Msg.aspx.
        b.Get("Order.aspx");
        // b.Option turns g2's GameName into its ddlGame option value; txtPay 88.5 checks that a
        // fractional bounty is stored exactly.
        PostOrder(b, second, "ddlGame", b.Option("ddlGame", Db.Scalar("select GameName from wan_Game where GameID=@p0", g2).ToString()),
            "rbtModeTime", "晚上", "txtPay", "88.5");
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=4", b.Url.PathAndQuery);
        o = Order(second);
        Assert.Equal(g2, Convert.ToInt32(o["GameID"]));
        Assert.Equal("晚上", o["ModeTime"]);
        Assert.Equal(88.5m, Convert.ToDecimal(o["Pay"]));
    }

    [Fact]
    public void OrderPagePrefillsTheStudioAndShowsTheCompanyQQ()
    {
        MakeGame(Db.Unique("单C")); MakeGame(Db.Unique("单D"));
        var b = new Browser();
        b.Get("Order.aspx?ID=31&Name=" + HttpUtility.UrlEncode("星辰工作室"));
        Assert.Equal("31", b.Form()["txtPracticeID"]);
        Assert.Equal("星辰工作室", b.Form()["txtPracticeName"]);
        // The prefilled studio name must be rendered readonly.
        Assert.Matches("readonly[^>]*name=\"txtPracticeName\"", b.Html);
        Assert.Contains("href=\"DOrder.aspx\"", b.Html);
        // The contact link carries the QQ of the first wan_Company row by CompanyID and is
        // followed by further query parameters.
        var qq = Db.Scalar("select CompanyQQ from wan_Company order by CompanyID limit 1").ToString();
        Assert.Contains("tencent://message/?uin=" + qq + "&", b.Html);

        string account = Db.Unique("acc");
        // Posts the prefilled values back; otherwise PostOrder's defaults would send studio 7 and
        // the default name.
        PostOrder(b, account, "txtPracticeID", b.Form()["txtPracticeID"], "txtPracticeName", b.Form()["txtPracticeName"]);
        var o = Order(account);
        Assert.Equal(31, Convert.ToInt32(o["PracticeID"]));
        Assert.Equal("星辰工作室", o["PracticeName"]);
    }

    [Fact]
    public void OrderWithoutQQOrRequiredFieldsIsRefused()
    {
        MakeGame(Db.Unique("单E")); MakeGame(Db.Unique("单F"));
        var b = new Browser();
        b.Get("Order.aspx");
        string account = Db.Unique("acc");
        // The account is the same in all three posts, so the final Assert.Null shows none of them
        // saved an order.
        PostOrder(b, account, "txtQQ", "");
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=8", b.Url.PathAndQuery);
        b.Get("Order.aspx");
        PostOrder(b, account, "txtAgreemet", "");
        // An empty agreement is refused without a redirect, so the browser stays on Order.aspx.
        Assert.EndsWith("/Order.aspx", b.Url.AbsolutePath);
        b.Get("Order.aspx");
        PostOrder(b, account, "txtPay", "一百五十"); // a bounty that is no number can't be saved, and the customer is told so
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=5", b.Url.PathAndQuery);
        Assert.Null(Order(account));
    }

    // ---- Register.aspx ----

    // The form fields that tick the game's box in cblGame, as a browser posts them (name and value).
    static string[] Check(Browser b, string game)
    {
        // Captures the generated checkbox name, which ends in cblGame$ and an index, and its value
        // from the input just before the label with the game's text; with no match both groups are
        // empty strings.
        var m = Regex.Match(b.Html, "name=\"([^\"]*cblGame\\$\\d+)\" value=\"([^\"]*)\" /><label[^>]*>" + Regex.Escape(game) + "</label>");
        return new[] { m.Groups[1].Value, m.Groups[2].Value };
    }

    static void PostRegister(Browser b, string user, string studio, params string[] more)
    {
        // Password and confirmation match at eight characters; the intro carries HTML so the test
        // can check it is stored verbatim.
        var fields = new List<string> { C + "txtUserName", user, C + "txtPassword", "secret12", C + "txtSecond", "secret12",
            C + "txtPracticeName", studio, C + "txtPracticeSimple", "专业代练", C + "txtPracticeIntro", "<p>我们<b>很快</b></p>",
            C + "txtPracticeRealName", "张三", C + "txtPracticeCardID", "110101199001011234", C + "txtPracticeQQ", "654321",
            C + "txtPracticeEmail", "a@example.com", C + "txtPracticeBCardID", "6222020200112233", C + "btnSave", "提交注册" };
        fields.AddRange(more);
        b.Post(fields.ToArray());
    }

    [Fact]
    public void StudioRegistersWithItsGamesRegionAndBankAndWaitsForApproval()
    {
        string ga = Db.Unique("注A"), gb = Db.Unique("注B");
        int a = MakeGame(ga), g2 = MakeGame(gb);
        string user = Db.Unique("u"), studio = Db.Unique("室");
        var b = new Browser();
        b.Get("Register.aspx");
        // Ticks both games, then picks region and bank by their visible text through b.Option, all
        // appended after the defaults.
        PostRegister(b, user, studio, Check(b, ga).Concat(Check(b, gb)).Concat(new[] {
            C + "ddlAddressName", b.Option(C + "ddlAddressName", "上海"), C + "ddlBankName", b.Option(C + "ddlBankName", "招商银行") }).ToArray());
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=4", b.Url.PathAndQuery);

        var u = Db.Table("select * from wan_Users where UserName=@p0", user).Rows[0];
        // A new account starts with State 0.
        Assert.Equal(0, Convert.ToInt32(u["State"]));
        // Stored password: MD5 over the UTF-16LE bytes of the text, written by
        // BitConverter.ToString as uppercase hex pairs joined by hyphens, 47 characters for the 16
        // bytes.
        Assert.Equal(BitConverter.ToString(MD5.Create().ComputeHash(Encoding.Unicode.GetBytes("secret12"))), u["Password"]);
        var p = Db.Table("select p.*, a.AddressName, k.BankName from wan_Practice p join wan_Address a on a.AddressID=p.AddressID join wan_Bank k on k.BankID=p.BankID where p.PracticeName=@p0", studio).Rows[0];
        Assert.Equal(u["UserID"].ToString(), p["UserID"].ToString());
        Assert.Equal("上海", p["AddressName"]);
        Assert.Equal("招商银行", p["BankName"]);
        Assert.Equal("<p>我们<b>很快</b></p>", p["PracticeIntro"]);
        var games = Db.Table("select GameID, GameName from wan_PGame where PracticeID=@p0 order by GameID", p["PracticeID"]);
        // The games are expected as a then g2 by GameID, since a was created first.
        Assert.Equal(new[] { a, g2 }, games.Rows.Cast<DataRow>().Select(r => Convert.ToInt32(r["GameID"])));
        Assert.Equal(ga, games.Rows[0]["GameName"]);
    }

    [Fact]
    public void TakenUserNameIsRefusedAndTheCorrectedFormKeepsItsChoices()
    {
        string game = Db.Unique("注C");
        MakeGame(game);
        string taken = Db.Unique("u"), user = Db.Unique("u"), studio = Db.Unique("室");
        Db.Execute("insert into wan_Users (UserName, Password) values (@p0, 'x')", taken);
        var b = new Browser();
        b.Get("Register.aspx");
        PostRegister(b, taken, studio, Check(b, game).Concat(new[] { C + "ddlAddressName", b.Option(C + "ddlAddressName", "天津") }).ToArray());
        Assert.Contains("该用户名已被注册", b.Text);
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wan_Practice where PracticeName=@p0", studio)));

        PostRegister(b, user, studio); // the same form again, only the name changed
        // This post names no game and no region, so 天津 and the game checked below have to come
        // from the form state the refused page kept.
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=4", b.Url.PathAndQuery);
        var p = Db.Table("select p.PracticeID, a.AddressName from wan_Practice p join wan_Address a on a.AddressID=p.AddressID where PracticeName=@p0", studio).Rows[0];
        Assert.Equal("天津", p["AddressName"]);
        Assert.Equal(game, Db.Scalar("select GameName from wan_PGame where PracticeID=@p0", p["PracticeID"]));
    }

    [Fact]
    public void RegisterRefusesBadPasswordsAndMissingFields()
    {
        string game = Db.Unique("注D");
        MakeGame(game);
        string user = Db.Unique("u");
        var b = new Browser();
        b.Get("Register.aspx");
        // A five-character password typed the same in both boxes gives ErrorUrl=9.
        PostRegister(b, user, Db.Unique("室"), Check(b, game).Concat(new[] { C + "txtPassword", "12345", C + "txtSecond", "12345" }).ToArray());
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=9", b.Url.PathAndQuery);
        b.Get("Register.aspx");
        // Only the confirmation differs from secret12, which gives ErrorUrl=10.
        PostRegister(b, user, Db.Unique("室"), Check(b, game).Concat(new[] { C + "txtSecond", "other123" }).ToArray());
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=10", b.Url.PathAndQuery);
        b.Get("Register.aspx");
        PostRegister(b, user, Db.Unique("室")); // no game chosen
        Assert.EndsWith("/Register.aspx", b.Url.AbsolutePath);
        // The same user name went through all three refusals, so a count of zero shows none of
        // them registered it.
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wan_Users where UserName=@p0", user)));
    }

    // ---- online payment ----

    // Posts Alipay.aspx without following the redirect to the (not rebuilt) gateway.
    static Uri PayByAlipay(string id, string name, string price)
    {
        var b = new Browser();
        b.Get("Alipay.aspx");
        var form = b.Form();
        form[C + "PayID"] = id; form[C + "PayName"] = name; form[C + "T_price"] = price; form[C + "Button1"] = "去支付宝付款";
        // Redirects are off so the 302 and its Location header can be read instead of being
        // followed to the gateway.
        using (var client = new HttpClient(new HttpClientHandler { AllowAutoRedirect = false }))
        {
            var response = client.PostAsync(new Uri(Browser.Root, "Alipay.aspx"), new FormUrlEncodedContent(form)).Result;
            Assert.Equal(302, (int)response.StatusCode);
            return response.Headers.Location;
        }
    }

    [Fact]
    public void AlipayRecordsThePendingPaymentAndSendsTheBuyerToTheSignedGatewayUrl()
    {
        // Rows[0] throws if row 2 is not marked IsDefault=1, failing the test before any post.
        var row = Db.Table("select * from wan_OnlinePay where IsDefault=1 AND OnlinePayID=2").Rows[0]; // as the page reads it
        var trades = new List<string>();
        foreach (var price in new[] { "100", "35.5" })
        {
            string name = Db.Unique("付");
            var url = PayByAlipay("4321", name, price);
            Assert.StartsWith("https://www.alipay.com/cooperate/gateway.do?", url.AbsoluteUri);
            var q = HttpUtility.ParseQueryString(url.Query);
            Assert.Equal(row["OnlineIntro"], q["partner"]);
            Assert.Equal(row["OnlineAccount"], q["seller_email"]);
            Assert.Equal(price, q["price"]);
            Assert.Equal(new Uri(Browser.Root, "alipay_return.aspx").AbsoluteUri, q["return_url"]); // this site, not the developer's machine
            Assert.Equal(new Uri(Browser.Root, "alipay_notify.aspx").AbsoluteUri, q["notify_url"]);
            trades.Add(q["out_trade_no"]);
            // Rebuilds the signed string from the decoded values of every parameter except sign
            // and sign_type, sorted by key in ordinal order and joined as key=value with &; keys
            // notify_url, partner and price give notify_url=…&partner=…&price=….
            var signed = string.Join("&", q.AllKeys.Where(k => k != "sign" && k != "sign_type").OrderBy(k => k, StringComparer.Ordinal).Select(k => k + "=" + q[k]));
            // The Alipay sign is lowercase hex MD5, over UTF-8 bytes, of that string with
            // OnlineKey appended.
            Assert.Equal(Md5(signed + row["OnlineKey"], "x2", Encoding.UTF8), q["sign"]);
            var pay = Db.Table("select * from wan_Online where PayName=@p0", name).Rows[0];
            Assert.Equal(4321, Convert.ToInt32(pay["BusinessID"]));
            Assert.Equal(decimal.Parse(price), Convert.ToDecimal(pay["Money"]));
            // The payment is written before the redirect, still with OnlineState 0.
            Assert.Equal(0, Convert.ToInt32(pay["OnlineState"]));
        }
        Assert.Matches("^\\d{17}$", trades[0]);
        Assert.NotEqual(trades[0], trades[1]); // two payments within a minute get their own trade numbers
    }

    [Fact]
    public void AlipayWithEmptyFieldsRecordsNothing()
    {
        string name = Db.Unique("付");
        PayByAlipay("", name, "10");
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wan_Online where PayName=@p0", name)));
    }

    /// <summary>
    /// Hex case follows format, x2 lower or X2 upper, with no separators: 32 characters for the
    /// 16-byte hash.
    /// </summary>
    static string Md5(string text, string format, Encoding encoding) =>
        string.Concat(MD5.Create().ComputeHash(encoding.GetBytes(text)).Select(x => x.ToString(format)));

    static string Return(string oid, string status, string amount, string name, string sign = null)
    {
        // The bank-return key comes from gateway row 1, which the NetPay test changes and then
        // restores.
        var key = Db.Scalar("select OnlineKey from wan_OnlinePay where IsDefault=1 AND OnlinePayID=1").ToString(); // as the page reads it
        // By default this is uppercase MD5 of oid, status, amount, CNY and key run together, e.g.
        // 5678+20+200.00+CNY+key; a caller passes its own sign to forge one.
        sign = sign ?? Md5(oid + status + amount + "CNY" + key, "X2", Encoding.UTF8);
        var b = new Browser();
        b.Get("Receive.aspx?v_oid=" + oid + "&v_pstatus=" + status + "&v_pstring=" + HttpUtility.UrlEncode("支付完成") + "&v_pmode=test&v_ordername="
            + HttpUtility.UrlEncode(name) + "&v_amount=" + amount + "&v_moneytype=CNY&v_md5info=" + sign);
        return b.Text;
    }

    [Fact]
    public void SignedBankReturnRecordsThePaidOrder()
    {
        foreach (var amount in new[] { "200.00", "66.60" })
        {
            string name = Db.Unique("网银");
            // Status 20 counts as paid: the page answers with the success text and records the
            // row.
            Assert.Contains("支付成功", Return("5678", "20", amount, name));
            var pay = Db.Table("select * from wan_Online where PayName=@p0", name).Rows[0];
            Assert.Equal(5678, Convert.ToInt32(pay["BusinessID"]));
            Assert.Equal(decimal.Parse(amount), Convert.ToDecimal(pay["Money"]));
            Assert.Equal(1, Convert.ToInt32(pay["OnlineState"]));
            Assert.Equal(1, Convert.ToInt32(pay["OnlinePayID"]));
        }
    }

    [Fact]
    public void BadSignatureOrFailedPaymentRecordsNothing()
    {
        string forged = Db.Unique("网银"), failed = Db.Unique("网银");
        // The forged sign leaves out the key, and the page must answer error.
        Assert.Contains("error", Return("5678", "20", "200.00", forged, Md5("5678" + "20" + "200.00" + "CNY", "X2", Encoding.UTF8)));
        // A correct sign with status 30 gives the not-successful text and records no row.
        Assert.Contains("支付未成功", Return("5678", "30", "200.00", failed));
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wan_Online where PayName in (@p0, @p1)", forged, failed)));
        Assert.Contains("error", new Browser().Get("Receive.aspx"));
    }

    [Fact]
    public void NetPaySendsTheBuyerToTheChinaBankGatewayWithTheRequestSignedByTheKeySetInTheBackOffice()
    {
        // Keeps row 1's merchant id and key so finally can restore them for the tests that sign
        // with them.
        var old = Db.Table("select OnlineIntro,OnlineKey from wan_OnlinePay where OnlinePayID=1").Rows[0];
        try
        {
            var admin = new Browser().LoginAdmin();
            admin.Get("Admin/OnLinePayManage.aspx");
            admin.PostBack(admin.Target("网银在线", "lnkEdit"));
            var key = Db.Unique("cbkey");
            // A fresh Db.Unique key shows the page signs with the value just saved.
            admin.Post("txtOnlineIntro", "22870807", "txtOnlineKey", key, "btnEdit", "修改");
            Assert.Contains("href=\"NetPayWangYin.aspx\"", new Browser().Get("PayMoney.aspx"));
            foreach (var (oid, name, amount) in new[] { ("5678", "张三", "200.00"), ("91", Db.Unique("网银"), "35.5") })
            {
                var b = new Browser();
                b.Get("NetPayWangYin.aspx");
                Assert.Contains("href=\"Alipay.aspx\"", b.Html);
                b.Post(C + "PayID", oid, C + "PayName", name, C + "T_price", amount, C + "Button1", "去网银在线付款");
                // The page renders a form that posts to the bank, not a redirect, so its hidden
                // fields can be read directly.
                Assert.Contains("<form method=\"post\" action=\"https://pay3.chinabank.com.cn/PayGate\">", b.Html);
                var f = b.Form();
                Assert.Equal(new[] { "22870807", oid, amount, "CNY", name, new Uri(Browser.Root, "Receive.aspx").AbsoluteUri },
                    new[] { f["v_mid"], f["v_oid"], f["v_amount"], f["v_moneytype"], f["v_ordername"], f["v_url"] });
                // The request sign order differs from the return's: amount, CNY, oid, merchant id,
                // v_url, then key, as uppercase MD5 over UTF-8.
                Assert.Equal(Md5(amount + "CNY" + oid + "22870807" + f["v_url"] + key, "X2", Encoding.UTF8), f["v_md5info"]);
            }
        }
        finally { Db.Execute("update wan_OnlinePay set OnlineIntro=@p0,OnlineKey=@p1 where OnlinePayID=1", old[0], old[1]); }
    }
}
