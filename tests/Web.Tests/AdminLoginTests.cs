/*
 * Checks the admin login page: its picture code, refused logins and the LoginTimes counter of the
 * seeded admin account. Tests read LoginTimes first and compare against that value, not a fixed
 * number. A refused login must leave the counter unchanged and end on Error/Msg.aspx, whose
 * ErrorUrl value tells the reasons apart. The last test fetches the picture without a session to
 * show it draws no code taken from the address.
 */
using System;
using Site;
using Xunit;

public class AdminLoginTests
{
    [Fact]
    public void SeededAdminLogsInWithTheCodeItsPictureShowsAndTheLoginIsRecorded()
    {
        var before = Convert.ToInt32(Db.Scalar("select LoginTimes from wan_Admin where UserName='admin'"));
        var b = new Browser();
        b.Get("Admin/Login.aspx");
        // Takes the src attribute of the img tag whose id is ValidateImage.
        var image = Browser.Attr(System.Text.RegularExpressions.Regex.Match(b.Html, "<img[^>]*id=\"ValidateImage\"[^>]*>").Value, "src");
        Assert.Equal("ValidateImage.aspx", image); // the code stays on the server, not in the picture's address
        var code = b.ReadValidator();
        Assert.Matches("^[0-9a-zA-Z]{6}$", code);
        // The code is posted in lower case and still accepted, so the check ignores case.
        // btnLogin.x and .y are the click coordinates a browser sends for an image button.
        b.Post("admin", "admin", "UserPassword", "admin", "Validator", code.ToLower(), "btnLogin.x", "1", "btnLogin.y", "1");
        Assert.EndsWith("/Admin/Admin_Default.aspx", b.Url.AbsolutePath);
        // One successful login adds exactly one to LoginTimes.
        Assert.Equal(before + 1, Convert.ToInt32(Db.Scalar("select LoginTimes from wan_Admin where UserName='admin'")));
    }

    [Fact]
    public void WrongPasswordWrongCodeAndEmptyFieldsAreRefused()
    {
        var before = Convert.ToInt32(Db.Scalar("select LoginTimes from wan_Admin where UserName='admin'"));
        var b = new Browser();
        b.Get("Admin/Login.aspx");
        // A wrong password with a correct code leads to ErrorUrl=2.
        b.Post("admin", "admin", "UserPassword", "wrong", "Validator", b.ReadValidator(), "btnLogin.x", "1", "btnLogin.y", "1");
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=2", b.Url.PathAndQuery);
        b.Get("Admin/Login.aspx");
        b.Post("admin", "admin", "UserPassword", "admin", "Validator", "xxxxxx", "btnLogin.x", "1", "btnLogin.y", "1"); // no code repeats a letter
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=2", b.Url.PathAndQuery);
        Assert.Equal(before, Convert.ToInt32(Db.Scalar("select LoginTimes from wan_Admin where UserName='admin'")));
        b.Get("Admin/Login.aspx");
        b.Post("admin", "admin", "UserPassword", "admin", "Validator", "", "btnLogin.x", "1", "btnLogin.y", "1");
        // An empty code leads to ErrorUrl=1, a different value from a wrong code.
        Assert.Equal("/Error/Msg.aspx?ErrorUrl=1", b.Url.PathAndQuery);
    }

    [Fact]
    public void ValidateImageDrawsTheLoginPagesCode()
    {
        var b = new Browser();
        b.Get("Admin/Login.aspx");
        var code = b.ReadValidator();
        Assert.Equal(6, code.Length);
        b.Get("Admin/Login.aspx");
        Assert.NotEqual(code, b.ReadValidator()); // each load of the login page draws a new code
        using (var client = new System.Net.Http.HttpClient())
        {
            // A new HttpClient carries no session cookie from the login page, and the Validator
            // value in the address must not be drawn.
            var response = client.GetAsync(new Uri(Browser.Root, "Admin/ValidateImage.aspx?Validator=abc123")).Result;
            Assert.Equal("image/png", response.Content.Headers.ContentType.MediaType);
            var png = response.Content.ReadAsByteArrayAsync().Result;
            // 0x89 is the first byte of every PNG signature.
            Assert.Equal(0x89, png[0]);
            // In a PNG the image width sits big-endian in bytes 16 to 19. The low two bytes must
            // give 10 pixels, the narrow picture that has no characters to draw.
            Assert.Equal(10, (png[18] << 8) | png[19]); // another session has no code, and the address gives none
        }
    }
}
