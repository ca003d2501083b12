using System;
using Site;
using Xunit;

public class AdminLoginTests
{
    [Fact]
    public void SeededAdminLogsInAndTheLoginIsRecorded()
    {
        var before = Convert.ToInt32(Db.Scalar("select LoginTimes from wan_Admin where UserName='admin'"));
        var b = new Browser();
        b.Get("Admin/Login.aspx");
        var image = Browser.Attr(System.Text.RegularExpressions.Regex.Match(b.Html, "<img[^>]*id=\"ValidateImage\"[^>]*>").Value, "src");
        Assert.Matches("ValidateImage\\.aspx\\?Validator=[0-9a-zA-Z]{6}$", image);
        b.Post("admin", "admin", "UserPassword", "admin", "Validator", "abc", "btnLogin.x", "1", "btnLogin.y", "1");
        Assert.EndsWith("/Admin/Admin_Default.aspx", b.Url.AbsolutePath);
        Assert.Equal(before + 1, Convert.ToInt32(Db.Scalar("select LoginTimes from wan_Admin where UserName='admin'")));
    }

    [Fact]
    public void WrongPasswordAndEmptyFieldsAreRefused()
    {
        var b = new Browser();
        b.Get("Admin/Login.aspx");
        b.Post("admin", "admin", "UserPassword", "wrong", "Validator", "abc", "btnLogin.x", "1", "btnLogin.y", "1");
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=2", b.Url.PathAndQuery);
        b.Get("Admin/Login.aspx");
        b.Post("admin", "admin", "UserPassword", "admin", "Validator", "", "btnLogin.x", "1", "btnLogin.y", "1");
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=1", b.Url.PathAndQuery);
    }

    [Fact]
    public void ValidateImageDrawsTheGivenText()
    {
        using (var client = new System.Net.Http.HttpClient())
        {
            var response = client.GetAsync(new Uri(Browser.Root, "Admin/ValidateImage.aspx?Validator=abc123")).Result;
            Assert.Equal("image/png", response.Content.Headers.ContentType.MediaType);
            var png = response.Content.ReadAsByteArrayAsync().Result;
            Assert.Equal(0x89, png[0]);
            Assert.Equal(6 * 14 + 10, (png[18] << 8) | png[19]); // the width holds six letters
        }
    }
}
