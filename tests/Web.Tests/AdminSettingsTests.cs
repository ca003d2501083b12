/*
 * Runs an already-started site through admin pages that edit agreements, join articles, phone
 * numbers, banner and couplet ads, customer service rows, bank accounts, payment gateways, skins
 * and disk space, and checks the database and public pages after each change. The unshown Browser
 * helper drives each page: a test logs in with Admin, opens a page with Get, then sends form
 * posts, postbacks or uploads. The unshown Db helper reads state and makes test rows. Each test
 * gives its rows names from Db.Unique, and its finally block deletes those rows or writes back the
 * values it read first, so tests don't lean on each other's leftovers.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using Site;
using Xunit;

// Admin pages for the site's fixed texts and settings: agreements, join terms, phone, ads, customer
// service, bank accounts, payment gateways, skins and disk space. Seeded rows a test changes are put back.
public class AdminSettingsTests
{
    // A 100x20 JPEG and a 60x40 GIF.
    static readonly byte[] Jpeg = Convert.FromBase64String("/9j/4AAQSkZJRgABAQAAAQABAAD/2wBDAAgGBgcGBQgHBwcJCQgKDBQNDAsLDBkSEw8UHRofHh0aHBwgJC4nICIsIxwcKDcpLDAxNDQ0Hyc5PTgyPC4zNDL/2wBDAQkJCQwLDBgNDRgyIRwhMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjIyMjL/wAARCAAUAGQDASIAAhEBAxEB/8QAHwAAAQUBAQEBAQEAAAAAAAAAAAECAwQFBgcICQoL/8QAtRAAAgEDAwIEAwUFBAQAAAF9AQIDAAQRBRIhMUEGE1FhByJxFDKBkaEII0KxwRVS0fAkM2JyggkKFhcYGRolJicoKSo0NTY3ODk6Q0RFRkdISUpTVFVWV1hZWmNkZWZnaGlqc3R1dnd4eXqDhIWGh4iJipKTlJWWl5iZmqKjpKWmp6ipqrKztLW2t7i5usLDxMXGx8jJytLT1NXW19jZ2uHi4+Tl5ufo6erx8vP09fb3+Pn6/8QAHwEAAwEBAQEBAQEBAQAAAAAAAAECAwQFBgcICQoL/8QAtREAAgECBAQDBAcFBAQAAQJ3AAECAxEEBSExBhJBUQdhcRMiMoEIFEKRobHBCSMzUvAVYnLRChYkNOEl8RcYGRomJygpKjU2Nzg5OkNERUZHSElKU1RVVldYWVpjZGVmZ2hpanN0dXZ3eHl6goOEhYaHiImKkpOUlZaXmJmaoqOkpaanqKmqsrO0tba3uLm6wsPExcbHyMnK0tPU1dbX2Nna4uPk5ebn6Onq8vP09fb3+Pn6/9oADAMBAAIRAxEAPwDi6KKK+ZP3EKKKKACiiigAooooAKKKKACiiigAooooAKKKKACiiigAooooAKKKKACiiigAooooAKKKKAP/2Q==");
    static readonly byte[] Gif = Convert.FromBase64String("R0lGODdhPAAoAIAAAPgAAAAAACwAAAAAPAAoAID4AAAAAAACMoSPqcvtD6OctNqLs968+w+G4kiW5omm6sq27gvH8kzX9o3n+s73/g8MCofEovGI1BUAADs=");
    /// <summary>
    /// 201 KB of zeros, one KB over the 200K limit the upload pages report (201*1024 = 205824
    /// against 204800). The size check has to reject it before any image decoding is tried.
    /// </summary>
    static readonly byte[] Big = new byte[201 * 1024];
    /// <summary>
    /// Built at class load so the banner test has a picture with a different aspect ratio from
    /// Jpeg.
    /// </summary>
    static readonly byte[] Tall = JpegOf(100, 50);

    /// <summary>
    /// A fresh Browser has its own cookies, so each call is a separate admin session; the
    /// concurrency tests rely on this.
    /// </summary>
    static Browser Admin() => new Browser().LoginAdmin();

    // A POST whose answer (or, without following redirects, its Location) is returned.
    static string Send(Uri url, string type, byte[] body, CookieContainer cookies, bool follow)
    {
        // HttpWebRequest is used here instead of Browser so redirects can be turned off and an
        // external gateway redirect is read, not followed.
        var request = (HttpWebRequest)WebRequest.Create(url);
        request.Method = "POST";
        request.ContentType = type;
        request.CookieContainer = cookies;
        request.AllowAutoRedirect = follow;
        // The body must be fully written before GetResponse sends the request.
        using (var stream = request.GetRequestStream()) stream.Write(body, 0, body.Length);
        using (var response = (HttpWebResponse)request.GetResponse())
            return follow ? new StreamReader(response.GetResponseStream(), Encoding.UTF8).ReadToEnd() : response.Headers["Location"];
    }

    static byte[] Fetch(string path)
    {
        // WebClient.DownloadData throws a WebException on a 404, so tests wrap this in
        // Assert.ThrowsAny to prove a file was removed.
        using (var client = new WebClient()) return client.DownloadData(new Uri(Browser.Root, path));
    }

    // A blank JPEG of the given size.
    static byte[] JpegOf(int width, int height)
    {
        using (var bitmap = new System.Drawing.Bitmap(width, height))
        using (var stream = new MemoryStream())
        {
            // Saving a Bitmap as JPEG goes through the System.Drawing encoder; the scaling tests
            // only read the width and height back, never the pixels.
            bitmap.Save(stream, System.Drawing.Imaging.ImageFormat.Jpeg);
            return stream.ToArray();
        }
    }

    // Width and height of a JPEG, PNG or GIF.
    static int[] Size(byte[] d)
    {
        // PNG starts with 0x89; its IHDR chunk holds the big-endian width at bytes 16..19 and the
        // height at 20..23.
        if (d[0] == 0x89) return new[] { d[16] << 24 | d[17] << 16 | d[18] << 8 | d[19], d[20] << 24 | d[21] << 16 | d[22] << 8 | d[23] };
        // GIF starts with 'G'; the logical screen width and height are little-endian 16-bit values
        // at bytes 6..7 and 8..9.
        if (d[0] == 'G') return new[] { d[6] | d[7] << 8, d[8] | d[9] << 8 };
        // JPEG: starting after the SOI marker, i points at each segment's 0xFF and jumps by 2 plus
        // the segment's big-endian length. SOF0 to SOF2 (0xC0 to 0xC2) store the height at i+5 and
        // the width at i+7, so they are swapped to return width first.
        for (int i = 2; i < d.Length; i += 2 + (d[i + 2] << 8 | d[i + 3]))
            if (d[i + 1] >= 0xC0 && d[i + 1] <= 0xC2) return new[] { d[i + 7] << 8 | d[i + 8], d[i + 5] << 8 | d[i + 6] };
        // Reached only if no frame header is found before the end; bad data can also throw
        // IndexOutOfRange first.
        throw new InvalidOperationException("not an image");
    }

    /// <summary>
    /// Row ids used by the tests: 1 user agreement, 2 registration terms, 3 order agreement, 4
    /// advertising terms.
    /// </summary>
    static string Agree(int id) => (string)Db.Scalar("select AgreeBody from wan_Agree where AgreeID=@p0", id);

    [Fact]
    public void AddAgreeShowsAndSavesTheUserAgreement()
    {
        // The original body is read before anything else, so the finally block can put it back
        // even if the post fails.
        var old = Agree(1);
        try
        {
            var b = Admin();
            b.Get("Admin/AddAgree.aspx");
            Assert.Contains(old, b.Text);
            // The body contains HTML tags and must come back byte-for-byte, which shows this page
            // stores markup unescaped.
            var text = Db.Unique("用户协议<b>新</b>");
            b.Post("txtAgreeBody", text, "btnSave", "保存");
            Assert.Equal(text, Agree(1));
            // An anonymous Browser proves the public order page reads the same row.
            Assert.Contains(text, new Browser().Get("DOrder.aspx"));
        }
        finally { Db.Execute("update wan_Agree set AgreeBody=@p0 where AgreeID=1", old); }
    }

    [Fact]
    public void GameOrderXSavesTheOrderAgreementWithTheEditorsName()
    {
        var old = Agree(3);
        try
        {
            var b = Admin();
            b.Get("Admin/GameOrderX.aspx");
            Assert.Contains(old, b.Text);
            var text = Db.Unique("下单协议<p>内容</p>");
            b.Post("editAgreeBody", text, "btnSave", "保存");
            Assert.Contains("修改数据成功", b.Html);
            Assert.Equal(text, Agree(3));
            // The page records the logged-in user's name in the row along with the body.
            Assert.Equal("admin", Db.Scalar("select Name from wan_Agree where AgreeID=3"));
            Assert.Contains(text, new Browser().Get("GameOrder.aspx"));
        }
        finally { Db.Execute("update wan_Agree set AgreeBody=@p0 where AgreeID=3", old); }
    }

    [Fact]
    public void AddggSavesTheAdvertisingTerms()
    {
        var old = Agree(4);
        try
        {
            var b = Admin();
            b.Get("Admin/Addgg.aspx");
            Assert.Contains(old, b.Text);
            var text = Db.Unique("广告服务");
            b.Post("editBody", text, "btnSave", "保存");
            Assert.Contains("广告服务内容更新成功", b.Html);
            Assert.Equal(text, Agree(4));
            // Advertising terms are the row the public bill page shows.
            Assert.Contains(text, new Browser().Get("bill.aspx"));
        }
        finally { Db.Execute("update wan_Agree set AgreeBody=@p0 where AgreeID=4", old); }
    }

    [Fact]
    public void DlbjmLogNShowsTheRegistrationTermsAndEditsThemOnlyWithAnId()
    {
        // Both Intro and AgreeBody are kept, since this page writes both columns.
        var row = Db.Table("select Intro,AgreeBody from wan_Agree where AgreeID=2").Rows[0];
        try
        {
            var b = Admin();
            b.Get("Admin/dlbjm_LogN.aspx");
            Assert.Contains((string)row["Intro"], b.Text);
            // Without an id in the query string the confirm button is rendered disabled, so
            // nothing can be saved from the list view.
            Assert.Contains("disabled", Regex.Match(b.Html, "<input[^>]*name=\"queding\"[^>]*>").Value);
            b.Get("Admin/dlbjm_LogN.aspx?id=2");
            Assert.Contains((string)row["AgreeBody"], b.Html);
            var body = Db.Unique("注册条款 it's");
            // The title carries angle brackets and the body an apostrophe, to check how each field
            // is cleaned.
            b.Post("title", "条款<新>", "zhengwen", body, "queding", "确定修改");
            Assert.Contains("修改加盟注册条款成功", b.Text);
            // The brackets are removed from the title ("条款<新>" becomes "条款新"), while the
            // apostrophe in the body survives as is.
            Assert.Equal("条款新", Db.Scalar("select Intro from wan_Agree where AgreeID=2"));
            Assert.Equal(body, Agree(2));
            Assert.Contains(body, new Browser().Get("RegisterAgree.aspx"));
        }
        finally { Db.Execute("update wan_Agree set Intro=@p0,AgreeBody=@p1 where AgreeID=2", row["Intro"], row["AgreeBody"]); }
    }

    [Fact]
    public void DlbjmIndexNListsTheJoinArticlesAndSavesOne()
    {
        string first = Db.Unique("加盟甲"), second = Db.Unique("加盟乙");
        // Two articles are inserted so the test can check that editing one leaves the other alone.
        Db.Execute("insert into wan_Join (JoinTitle,JoinBody,Name) values (@p0,'正文甲',''),(@p1,'正文乙','')", first, second);
        // The id is read back because identity values are assigned by the database.
        var id = Convert.ToInt32(Db.Scalar("select JoinID from wan_Join where JoinTitle=@p0", second));
        try
        {
            var b = Admin();
            b.Get("Admin/dlbjm_indexN.aspx");
            Assert.Contains(first, b.Text);
            // The list links each article to the same page with its id, which opens the edit form.
            Assert.Contains("dlbjm_indexN.aspx?id=" + id, b.Html);
            b.Get("Admin/dlbjm_indexN.aspx?id=" + id);
            Assert.Contains("正文乙", b.Html);
            b.Post("title", second + "改", "zhengwen", "<p>新的正文</p>", "queding", "确定修改");
            Assert.Contains("修改首页加盟条款成功", b.Text);
            var saved = Db.Table("select JoinTitle,JoinBody,Name from wan_Join where JoinID=@p0", id).Rows[0];
            Assert.Equal(second + "改", saved["JoinTitle"]);
            Assert.Equal("<p>新的正文</p>", saved["JoinBody"]);
            // Saving stamps the editing admin's name over the empty Name the row was inserted
            // with.
            Assert.Equal("admin", saved["Name"]);
            Assert.Contains("<p>新的正文</p>", new Browser().Get("Join.aspx?id=" + id));
            // The untouched sibling keeps its body, so the update is limited to the chosen id.
            Assert.Equal("正文甲", Db.Scalar("select JoinBody from wan_Join where JoinTitle=@p0", first));
        }
        finally { Db.Execute("delete from wan_Join where JoinTitle in (@p0,@p1,@p2)", first, second, second + "改"); }
    }

    [Fact]
    public void DlbjmFonNSavesThePhoneWithoutAngleBracketsOrQuotes()
    {
        // Every company row is kept, since the page edits them in a repeater and the restore loop
        // writes each one back.
        var old = Db.Table("select CompanyID,CompanyPhone from wan_Company");
        try
        {
            var b = Admin();
            b.Get("Admin/dlbjm_FonN.aspx");
            // Only the first repeater row's text box name is used; its Edit button shares the same
            // ctlNN prefix, so replacing "dianhua" gives the matching button.
            var box = Regex.Match(b.Html, "name=\"(Repeater1\\$ctl\\d+\\$dianhua)\"").Groups[1].Value;
            Assert.Contains(old.Rows[0]["CompanyPhone"].ToString(), b.Html);
            var phone = Db.Unique("0755-");
            // The phone is wrapped in '<' and "'>" so the test can check those characters are
            // removed.
            b.PostBack(box.Replace("dianhua", "Edit"), "", box, "<" + phone + "'>");
            Assert.Contains("批量电话修改成功", b.Text);
            // Exactly one row holds the cleaned number, so the edit touched only the chosen row
            // and stripped the brackets and quote.
            Assert.Equal(1, Convert.ToInt32(Db.Scalar("select count(*) from wan_Company where CompanyPhone=@p0", phone)));
            Assert.Contains(phone, new Browser().Get("WebSiteInfo.aspx"));
        }
        finally { foreach (System.Data.DataRow r in old.Rows) Db.Execute("update wan_Company set CompanyPhone=@p0 where CompanyID=@p1", r["CompanyPhone"], r["CompanyID"]); }
    }

    [Fact]
    public void AddGuangUploadsBannersScaledTo591Wide()
    {
        var b = Admin();
        b.Get("Admin/AddGuang.aspx");
        // A picture named .JPG lands in the file the home page shows, too.
        Assert.Contains("上传图片成功", b.Upload("UpPhoto1", "x.JPG", "image/jpeg", Tall, "btnSave1", "上传"));
        // 100x50 scaled to 591 wide gives 50*591/100 = 295.5, stored as 295, so the height keeps
        // the ratio and is rounded down.
        Assert.Equal(new[] { 591, 295 }, Size(Fetch("Picture/01.jpg")));
        Assert.Contains("上传图片成功", b.Upload("UpPhoto1", "a.jpg", "image/jpeg", Jpeg, "btnSave1", "上传"));
        // 100x20 gives 20*591/100 = 118.2, so 118; the second upload to slot 1 overwrites 01.jpg.
        Assert.Equal(new[] { 591, 118 }, Size(Fetch("Picture/01.jpg")));
        Assert.Contains("上传图片成功", b.Upload("UpPhoto2", "b.jpg", "image/jpeg", Jpeg, "btnSave2", "上传"));
        Assert.Equal(new[] { 591, 118 }, Size(Fetch("Picture/02.jpg")));
        // The anonymous home page must reference both slots by their fixed file names.
        var home = new Browser().Get("");
        Assert.Contains("<img src=\"Picture/01.jpg\"", home);
        Assert.Contains("<img src=\"Picture/02.jpg\"", home);
    }

    [Fact]
    public void AddGuangRefusesBannersOfTheWrongTypeOrSize()
    {
        var b = Admin();
        b.Get("Admin/AddGuang.aspx");
        // A GIF is refused for the banner slots even though it is a valid picture.
        Assert.Contains("上传图片的格式必须为.jpg格式", b.Upload("UpPhoto1", "a.gif", "image/gif", Gif, "btnSave1", "上传"));
        // Big has a .jpg name and type, so only its size can be the reason for refusal.
        Assert.Contains("上传图片的大小不能超过200K", b.Upload("UpPhoto2", "b.jpg", "image/jpeg", Big, "btnSave2", "上传"));
        // A file whose name is not a picture's is refused even when the browser calls it a picture.
        Assert.Contains("上传图片的格式必须为.jpg格式", b.Upload("UpPhoto1", "a.txt", "image/jpeg", Jpeg, "btnSave1", "上传"));
        // The couplet slot, which does accept GIFs, still rejects a .txt name.
        Assert.Contains("上传图片的格式必须为.jpg格式", b.Upload("UpPhoto3", "c.txt", "image/gif", Gif, "BtnDuiLian", "生成广告"));
        // Neither refused upload left a file under these names.
        Assert.ThrowsAny<Exception>(() => Fetch("Picture/01.txt"));
        Assert.ThrowsAny<Exception>(() => Fetch("Picture/d01.txt"));
        // A post with the upload button but no file gets the "choose a picture" message.
        b.Post("btnSave1", "上传");
        Assert.Contains("请选择上传图片", b.Html);
    }

    [Fact]
    public void AddGuangWritesTheCoupletScriptOrSwitchesItOff()
    {
        var b = Admin();
        b.Get("Admin/AddGuang.aspx");
        var link = "http://example.com/" + Db.Unique("ad");
        // The width, height, link and tooltip fields all end up in the generated img and a tags
        // checked below.
        var html = b.Upload("UpPhoto3", "c.gif", "image/gif", Gif, "G_kuan", "90", "G_gao", "200", "G_link", link, "G_tishi", "提示", "BtnDuiLian", "生成广告");
        Assert.Contains("添加广告成功", html);
        // The home page includes a.js on every load, so the script contents decide what visitors
        // see.
        Assert.Contains("<script type=\"text/javascript\" src=\"App_Themes/a.js\"></script>", new Browser().Get("")); // the home page runs it
        var script = System.Text.Encoding.UTF8.GetString(Fetch("App_Themes/a.js"));
        // The stored picture name is captured from the script so the file itself can be fetched.
        var img = Regex.Match(script, "<img src=(Picture/\\d+\\.gif) border=0 width=90 height=200 title=提示>");
        Assert.True(img.Success, script);
        Assert.Contains("<a href=" + link + " target=_blank>", script);
        // The GIF is stored unchanged, unlike banners, which are re-encoded to 591 wide.
        Assert.Equal(Gif, Fetch(img.Groups[1].Value));
        // A flash ad needs a flash file: a picture is refused and the script stays as it was.
        Assert.Contains("请您选择正确的上传文件格式", b.Upload("UpPhoto3", "c.gif", "image/gif", Gif, b.Name("G_LeiX"), "1", "BtnDuiLian", "生成广告"));
        // The earlier link is still in a.js, so a refused post doesn't rewrite the script.
        Assert.Contains(link, System.Text.Encoding.UTF8.GetString(Fetch("App_Themes/a.js")));
        // Switched on without a file: nothing is written.
        b.Post("BtnDuiLian", "生成广告");
        Assert.DoesNotContain("添加广告成功", b.Html);
        // With G_QiY posted as null the save succeeds without any file and a.js becomes only the
        // comment line checked next.
        b.Post(b.Name("G_QiY"), null, "BtnDuiLian", "生成广告");
        Assert.Contains("添加广告成功", b.Html);
        Assert.Equal("//禁用广告", System.Text.Encoding.UTF8.GetString(Fetch("App_Themes/a.js")));
    }

    [Fact]
    public void OnLineManageXEditsACustomerServiceNameAndQQ()
    {
        string name = Db.Unique("客服"), other = Db.Unique("客服");
        // Two rows let the test open one for editing while another session opens the other.
        Db.Execute("insert into wan_Custom (RealName,CustomQQ) values (@p0,'111'),(@p1,'222')", name, other);
        try
        {
            var b = Admin();
            b.Get("Admin/OnLineManageX.aspx");
            Assert.Contains(other, b.Text);
            // Before a row is picked the edit button is disabled, so a bare save can't change
            // anything.
            Assert.Contains("disabled", Regex.Match(b.Html, "<input[^>]*name=\"btnEdit\"[^>]*>").Value);
            b.PostBack(b.Target(name, "lnkEdit"));
            Assert.Equal(name, Browser.Attr(Regex.Match(b.Html, "<input[^>]*name=\"txtRealName\"[^>]*>").Value, "value"));
            var second = Admin(); // meanwhile another admin opens the other row
            second.Get("Admin/OnLineManageX.aspx");
            // A second admin session picks the other row between the first session's pick and its
            // save.
            second.PostBack(second.Target(other, "lnkEdit"));
            b.Post("txtRealName", name + "改", "txtCustomQQ", "123456", "btnEdit", "修改");
            Assert.Contains("客服数据修改成功", b.Html);
            Assert.Equal("123456", Db.Scalar("select CustomQQ from wan_Custom where RealName=@p0", name + "改"));
            // The other row keeps QQ "222", so which row a session is editing isn't overwritten by
            // another session's choice.
            Assert.Equal("222", Db.Scalar("select CustomQQ from wan_Custom where RealName=@p0", other));
            Assert.Contains(name + "改", new Browser().Get("CustomCenter.aspx"));
        }
        finally { Db.Execute("delete from wan_Custom where RealName in (@p0,@p1,@p2)", name, name + "改", other); }
    }

    [Fact]
    public void PayMentManageEditsABankAccountAndReplacesItsPicture()
    {
        string name = Db.Unique("测试银行"), other = Db.Unique("测试银行");
        // Two bank rows; the second admin session picks the second row while the first session is
        // editing.
        Db.Execute("insert into wan_PayMent (PayMentName,PayMentDetail,Url,IsDefault,IsDisabled) values (@p0,'账号1','',0,1),(@p1,'账号2','',0,0)", name, other);
        try
        {
            var b = Admin();
            b.Get("Admin/PayMentManage.aspx");
            Assert.Contains(other, b.Text);
            b.PostBack(b.Target(name, "lnkEdit"));
            var admin2 = Admin(); // meanwhile another admin opens the other row
            admin2.Get("Admin/PayMentManage.aspx");
            admin2.PostBack(admin2.Target(other, "lnkEdit"));
            b.Post("txtPayMentName", name, "txtPayMentDetail", "户名：甲 账号：1", "btnEdit", "修改");
            Assert.Contains("数据修改成功", b.Html);
            Assert.Equal("户名：甲 账号：1", Db.Scalar("select PayMentDetail from wan_PayMent where PayMentName=@p0", name));
            b.PostBack(b.Target(name, "lnkEdit"));
            // Uploading again after reopening the row stores a picture path in Url.
            b.Upload("UpPhoto", "bank.gif", "image/gif", Gif, "btnEdit", "修改");
            var first = (string)Db.Scalar("select Url from wan_PayMent where PayMentName=@p0", name);
            // Url is stored as a backslash path like \Picture\123.gif and has to be turned into a
            // forward-slash URL before it is fetched.
            Assert.Matches("^\\\\Picture\\\\\\d+\\.gif$", first);
            Assert.Equal(Gif, Fetch(first.Replace('\\', '/').TrimStart('/')));
            // The admin page shows the picture with a ".." prefix, one folder up from Admin.
            Assert.Contains("<img src='.." + first.Replace('\\', '/') + "'", b.Html);
            b.PostBack(b.Target(name, "lnkEdit"));
            b.Upload("UpPhoto", "bank.jpg", "image/jpeg", Jpeg, "btnEdit", "修改");
            var second = (string)Db.Scalar("select Url from wan_PayMent where PayMentName=@p0", name);
            // The replacement gets a new file name, not the same one.
            Assert.NotEqual(first, second);
            Assert.Equal(Jpeg, Fetch(second.Replace('\\', '/').TrimStart('/')));
            // The public pay page uses the path without its leading slash.
            Assert.Contains("<img src='" + second.Replace('\\', '/').TrimStart('/') + "'", new Browser().Get("PayMoney.aspx"));
            // The old picture file is deleted when it is replaced.
            Assert.ThrowsAny<Exception>(() => Fetch(first.Replace('\\', '/').TrimStart('/')));
            // The other session's row kept its detail through all of these edits.
            Assert.Equal("账号2", Db.Scalar("select PayMentDetail from wan_PayMent where PayMentName=@p0", other));
        }
        finally { Db.Execute("delete from wan_PayMent where PayMentName in (@p0,@p1)", name, other); }
    }

    [Fact]
    public void PayMentManageRefusesAnEmptyNameOrANonPicture()
    {
        var name = Db.Unique("测试银行");
        Db.Execute("insert into wan_PayMent (PayMentName,PayMentDetail) values (@p0,'账号')", name);
        try
        {
            var b = Admin();
            b.Get("Admin/PayMentManage.aspx");
            b.PostBack(b.Target(name, "lnkEdit"));
            // An empty bank name is refused before any save.
            b.Post("txtPayMentName", "", "btnEdit", "修改");
            Assert.Contains("银行名称不能为空", b.Html);
            // A .txt upload with a text/plain type is refused even with a valid name and a new
            // detail in the same post.
            b.Upload("UpPhoto", "bank.txt", "text/plain", new byte[] { 65 }, "txtPayMentName", name, "txtPayMentDetail", "改", "btnEdit", "修改");
            Assert.Contains("只能上传图片文件", b.Html);
            // The detail is unchanged, so a refused picture stops the whole save and not just the
            // upload.
            Assert.Equal("账号", Db.Scalar("select PayMentDetail from wan_PayMent where PayMentName=@p0", name));
        }
        finally { Db.Execute("delete from wan_PayMent where PayMentName=@p0", name); }
    }

    [Fact]
    public void PayMentManageSwitchesDefaultAndShown()
    {
        string name = Db.Unique("测试银行"), other = Db.Unique("测试银行");
        // Both rows start with IsDefault and IsDisabled at 0.
        Db.Execute("insert into wan_PayMent (PayMentName,IsDefault,IsDisabled) values (@p0,0,0),(@p1,0,0)", name, other);
        try
        {
            var b = Admin();
            b.Get("Admin/PayMentManage.aspx");
            b.PostBack(b.Target(name, "lnkDefault"));
            b.PostBack(b.Target(name, "lnkDisabled"));
            var row = Db.Table("select IsDefault,IsDisabled from wan_PayMent where PayMentName=@p0", name).Rows[0];
            // lnkDefault sets IsDefault to 1 and lnkDisabled flips IsDisabled from 0 to 1.
            Assert.Equal(new[] { 1, 1 }, new[] { Convert.ToInt32(row[0]), Convert.ToInt32(row[1]) });
            // The public pay page lists the bank while IsDisabled is 1 and drops it once the flag
            // is back to 0.
            Assert.Contains(name, new Browser().Get("PayMoney.aspx"));
            b.PostBack(b.Target(name, "lnkDisabled"));
            Assert.Equal(0, Convert.ToInt32(Db.Scalar("select IsDisabled from wan_PayMent where PayMentName=@p0", name)));
            Assert.DoesNotContain(name, new Browser().Get("PayMoney.aspx"));
            // The sum is 0, so neither flag changed on the other row.
            Assert.Equal(0, Convert.ToInt32(Db.Scalar("select IsDefault+IsDisabled from wan_PayMent where PayMentName=@p0", other)));
        }
        finally { Db.Execute("delete from wan_PayMent where PayMentName in (@p0,@p1)", name, other); }
    }

    [Fact]
    public void OnLinePayManageEditsAGatewayAndSwitchesItOnAndOff()
    {
        // Gateway rows 1 and 2 are read whole so the finally block can restore them column by
        // column.
        var old = Db.Table("select OnlinePayID,OnlineIntro,OnlineAccount,OnlineKey,IsDefault from wan_OnlinePay where OnlinePayID in (1,2)");
        try
        {
            var b = Admin();
            b.Get("Admin/OnLinePayManage.aspx");
            // The seeded partner id is expected on the list page.
            Assert.Contains("2088000000000000", b.Text);
            // The 支付宝 edit saves into row 2, as the asserts below show.
            b.PostBack(b.Target("支付宝", "lnkEdit"));
            Assert.Contains("alipay-seller@example.com", b.Html);
            var second = Admin(); // meanwhile another admin opens the other gateway
            second.Get("Admin/OnLinePayManage.aspx");
            // The other admin session picks 网银在线, which is row 1, before the first session saves.
            second.PostBack(second.Target("网银在线", "lnkEdit"));
            var key = Db.Unique("key");
            b.Post("txtOnlineIntro", "2088111122223333", "txtOnlineAccount", "seller@example.org", "txtOnlineKey", key, "btnEdit", "修改");
            Assert.Contains("数据修改成功", b.Html);
            var row = Db.Table("select OnlineIntro,OnlineAccount,OnlineKey from wan_OnlinePay where OnlinePayID=2").Rows[0];
            Assert.Equal(new object[] { "2088111122223333", "seller@example.org", key }, row.ItemArray);
            // Row 1 keeps its seeded OnlineIntro, so the first session's save went to its own row.
            Assert.Equal("1000000", Db.Scalar("select OnlineIntro from wan_OnlinePay where OnlinePayID=1"));
            // Alipay.aspx sends the buyer to the gateway with what was saved here.
            var pay = new Browser();
            pay.Get("Alipay.aspx");
            // The form's fields are copied and the pay button's value is added, as a browser would
            // send them when the button is clicked.
            var form = pay.Form();
            form[pay.Name("Button1")] = "去支付宝付款";
            var query = string.Join("&", form.Select(kv => Uri.EscapeDataString(kv.Key) + "=" + Uri.EscapeDataString(kv.Value)));
            // A new, empty cookie jar is passed and redirects are not followed, so the gateway's
            // address is read from Location without leaving the site.
            var location = Send(pay.Url, "application/x-www-form-urlencoded", Encoding.UTF8.GetBytes(query), new CookieContainer(), false);
            Assert.Contains("partner=2088111122223333", location);
            // The saved email appears URL-encoded, with @ as %40.
            Assert.Contains("seller_email=seller%40example.org", location);
            // Both gateways are forced on so the next switch has a known starting point.
            Db.Execute("update wan_OnlinePay set IsDefault=1 where OnlinePayID in (1,2)");
            b.PostBack(b.Target("网银在线", "lnkDefault"));
            // The switch turns row 1 off and leaves row 2 on; a second click turns row 1 back on.
            Assert.Contains("已关闭", b.Text);
            Assert.Equal(0, Convert.ToInt32(Db.Scalar("select IsDefault from wan_OnlinePay where OnlinePayID=1")));
            Assert.Equal(1, Convert.ToInt32(Db.Scalar("select IsDefault from wan_OnlinePay where OnlinePayID=2")));
            b.PostBack(b.Target("网银在线", "lnkDefault"));
            Assert.Equal(1, Convert.ToInt32(Db.Scalar("select IsDefault from wan_OnlinePay where OnlinePayID=1")));
            // A partner id and a key are required.
            b.PostBack(b.Target("支付宝", "lnkEdit"));
            // Only the key is posted, and it is empty, so the save is refused.
            b.Post("txtOnlineKey", "", "btnEdit", "修改");
            Assert.Contains("商户编号和密钥不能为空", b.Html);
            // The earlier key remains, so a refused save writes nothing.
            Assert.Equal(key, Db.Scalar("select OnlineKey from wan_OnlinePay where OnlinePayID=2"));
        }
        finally
        {
            foreach (System.Data.DataRow r in old.Rows)
                Db.Execute("update wan_OnlinePay set OnlineIntro=@p0,OnlineAccount=@p1,OnlineKey=@p2,IsDefault=@p3 where OnlinePayID=@p4", r[1], r[2], r[3], r[4], r[0]);
        }
    }

    [Fact]
    public void AdminWzLinksTheSettingsPages()
    {
        var b = Admin();
        b.Get("Admin/admin_wz.aspx");
        Assert.Contains("href=\"PayMentManage.aspx\"", b.Html);
        Assert.Contains("href=\"OnLinePayManage.aspx\"", b.Html);
    }

    static int StyleID(string title) => Convert.ToInt32(Db.Scalar("select StyleID from wang_Style where StyleTitle=@p0", title));

    static void RestoreDefaultStyle()
    {
        // Every skin except Win loses the default flag first, so exactly the Win row ends up as
        // default.
        Db.Execute("update wang_Style set IsDefault=0 where StylePath<>'Win'");
        Db.Execute("update wang_Style set IsDefault=1 where StylePath='Win'");
    }

    [Fact]
    public void DrAddsASkinWithAThumbnail180WideAndMbDeletesItWithItsPicture()
    {
        var title = Db.Unique("皮肤");
        try
        {
            var b = Admin();
            b.Get("Admin/dr.aspx");
            // Mname is the skin title, Path the theme folder, and FileUp the preview picture.
            var html = b.Upload("FileUp", "skin.gif", "image/gif", Gif, "Mname", title, "Path", "Blue", "Button1", "添加");
            Assert.Contains("添加模板成功", html);
            var row = Db.Table("select StylePic,StylePath,IsDefault from wang_Style where StyleTitle=@p0", title).Rows[0];
            // A skin added without the default box is stored with IsDefault 0.
            Assert.Equal(new object[] { "Blue", 0 }, new[] { row[1], Convert.ToInt32(row[2]) });
            // StylePic is stored relative to Admin ("../Picture/x_NNN.gif"), so the "../" is
            // stripped before the file is fetched from the site root.
            var pic = Regex.Match((string)row[0], "^\\.\\./(Picture/x_\\d+\\.gif)$").Groups[1].Value;
            // The 60x40 GIF is scaled to 180 wide, 40*180/60 = 120 high.
            Assert.Equal(new[] { 180, 120 }, Size(Fetch(pic)));

            b.Get("Admin/mb.aspx");
            Assert.Contains(title, b.Text);
            Assert.Contains("src='../Picture/x_Win.gif'", b.Html); // the seeded default skin's preview
            Assert.NotEmpty(Fetch("Picture/x_Win.gif"));
            b.PostBack(b.Target(title, "Delet"));
            Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wang_Style where StyleTitle=@p0", title)));
            // Deleting the skin from mb.aspx also removes its preview file.
            Assert.ThrowsAny<Exception>(() => Fetch(pic));
        }
        finally { Db.Execute("delete from wang_Style where StyleTitle=@p0", title); }
    }

    [Fact]
    public void DrRefusesAPictureOfTheWrongTypeOrSize()
    {
        var title = Db.Unique("皮肤");
        var b = Admin();
        b.Get("Admin/dr.aspx");
        Assert.Contains("上传的图片格式不正确", b.Upload("FileUp", "skin.txt", "text/plain", Gif, "Mname", title, "Path", "Blue", "Button1", "添加"));
        // A .txt name is refused even when the browser sends an image type.
        Assert.Contains("上传的图片格式不正确", b.Upload("FileUp", "skin.txt", "image/gif", Gif, "Mname", title, "Path", "Blue", "Button1", "添加"));
        Assert.Contains("上传预览图的大小不能超过200KB", b.Upload("FileUp", "skin.gif", "image/gif", Big, "Mname", title, "Path", "Blue", "Button1", "添加"));
        // No row exists, so every refused upload stopped before the insert; nothing needs cleaning
        // up.
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wang_Style where StyleTitle=@p0", title)));
    }

    [Fact]
    public void DrCanAddTheDefaultSkinAndMbMakesAnotherOneTheDefault()
    {
        string first = Db.Unique("皮肤"), second = Db.Unique("皮肤");
        // A second skin is inserted directly, pointing at theme folder Red.
        Db.Execute("insert into wang_Style (StylePic,StyleTitle,StylePath,IsDefault) values ('../Picture/none.gif',@p0,'Red',0)", second);
        try
        {
            var b = Admin();
            b.Get("Admin/dr.aspx");
            // The moren box checked at insert makes the new skin the default straight away.
            b.Upload("FileUp", "skin.jpg", "image/jpeg", Jpeg, "Mname", first, "Path", "Green", b.Name("moren"), "on", "Button1", "添加");
            Assert.Equal("Green", Db.Scalar("select StylePath from wang_Style where IsDefault=1"));
            b.Get("Admin/mb.aspx");
            // XiTongMoRen moves the default flag to the chosen skin, and the public pages then
            // load its folder's stylesheet.
            b.PostBack(b.Target(second, "XiTongMoRen"));
            Assert.Equal(second, Db.Scalar("select StyleTitle from wang_Style where IsDefault=1"));
            Assert.Contains("App_Themes/Red/StyleSheet.css", new Browser().Get("GameOrder.aspx"));
            // Only the table row holding the new default is checked for the √ mark.
            Assert.Contains("√", Regex.Matches(b.Html, "<tr\\b.*?</tr>", RegexOptions.Singleline).Cast<Match>().First(m => m.Value.Contains(second)).Value);
            // The default skin can't be deleted.
            b.PostBack(b.Target(second, "Delet"));
            // The default skin's delete is refused with a message, and its row stays.
            Assert.Contains("不能删除系统默认模板", b.Text);
            Assert.Equal(1, Convert.ToInt32(Db.Scalar("select count(*) from wang_Style where StyleTitle=@p0", second)));
            // The page is loaded again before the next postback.
            b.Get("Admin/mb.aspx");
            b.PostBack(b.Target(first, "Delet"));
            Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wang_Style where StyleTitle=@p0", first)));
        }
        finally
        {
            Db.Execute("delete from wang_Style where StyleTitle in (@p0,@p1)", first, second);
            // Both test skins are gone by now, so the default has to be put back on Win.
            RestoreDefaultStyle();
        }
    }

    [Fact]
    public void MbPagesTheSkinsAndKeepsWinFromBeingDeleted()
    {
        var prefix = Db.Unique("翻页");
        // Eleven extra skins plus the seeded ones give mb.aspx more than one page.
        for (int i = 0; i < 11; i++)
            Db.Execute("insert into wang_Style (StylePic,StyleTitle,StylePath,IsDefault) values ('../Picture/none.gif',@p0,'P',0)", prefix + "-" + i);
        try
        {
            var b = Admin();
            b.Get("Admin/mb.aspx");
            // The last skin inserted shows on page 1 and not on page 2.
            Assert.Contains(prefix + "-10", b.Text);
            Assert.Contains("页次：1/", b.Text);
            b.PostBack("NextPage");
            Assert.Contains("页次：2/", b.Text);
            Assert.DoesNotContain(prefix + "-10", b.Text);
            b.PostBack("LastPage");
            // On the last page the Win row is found by its path cell.
            var win = Regex.Matches(b.Html, "<tr\\b.*?</tr>", RegexOptions.Singleline).Cast<Match>().First(m => m.Value.Contains(">Win<")).Value;
            // ASP.NET renders a disabled LinkButton as an anchor with class aspNetDisabled and no
            // href, so Win's delete can't be clicked.
            Assert.Matches("<a id=\"[^\"]*Delet[^\"]*\" class=\"aspNetDisabled\">", win);
        }
        finally { Db.Execute("delete from wang_Style where StyleTitle like @p0", prefix + "%"); }
    }

    [Fact]
    public void SpaceSizeNShowsTheSpaceTheSiteUses()
    {
        var b = Admin();
        b.Get("Admin/SpaceSizeN.aspx");
        // The page reports the site's total size in bytes inside full-width parentheses; anything
        // over 100000 is accepted.
        var bytes = long.Parse(Regex.Match(b.Text, "（(\\d+) 字节）").Groups[1].Value);
        Assert.True(bytes > 100000, b.Text);
    }

    [Theory]
    [InlineData("GameOrderX.aspx")]
    [InlineData("Addgg.aspx")]
    [InlineData("dlbjm_indexN.aspx")]
    [InlineData("OnLineManageX.aspx")]
    [InlineData("PayMentManage.aspx")]
    [InlineData("OnLinePayManage.aspx")]
    [InlineData("admin_wz.aspx")]
    [InlineData("mb.aspx")]
    [InlineData("dr.aspx")]
    [InlineData("SpaceSizeN.aspx")]
    public void PagesNeedALoginAndTheirPermission(string page)
    {
        var anonymous = new Browser();
        anonymous.Get("Admin/" + page);
        // Without a login each page answers with a script that sends the top frame to Login.aspx.
        Assert.Contains("top.location='Login.aspx'", anonymous.Html);

        string role = Db.Unique("组"), name = Db.Unique("adm");
        // The new role's RoleNo holds only ',4000,', which doesn't cover the page under test.
        Db.Execute("insert into wan_Role (RoleName,RoleNo) values (@p0,',4000,')", role);
        // The new admin copies the password of the admin account, so the same password logs in.
        Db.Execute("insert into wan_Admin (UserName,Password,RoleID) select @p0,Password,(select RoleID from wan_Role where RoleName=@p1) from wan_Admin where UserName='admin'", name, role);
        try
        {
            var b = new Browser().LoginAdmin(name, "admin");
            b.Get("Admin/" + page);
            // A logged-in admin whose role lacks the page lands on Error.aspx instead.
            Assert.EndsWith("/Admin/Error.aspx", b.Url.AbsolutePath);
        }
        finally
        {
            // The admin row is deleted before its role, since it points at the role's id.
            Db.Execute("delete from wan_Admin where UserName=@p0", name);
            Db.Execute("delete from wan_Role where RoleName=@p0", role);
        }
    }
}
