/*
 * Checks that Error/Msg.aspx turns a numeric ErrorUrl into its message and a back link: code 2
 * goes back through document.referrer and code 7 through history.go(-1). A code that is not a
 * number shows no message and no link.
 */
using Site;
using Xunit;

public class ErrorMsgTests
{
    [Fact]
    public void EachCodeShowsItsMessageAndLink()
    {
        var b = new Browser();
        b.Get("Error/Msg.aspx?ErrorUrl=2");
        Assert.Contains("用户名，密码或验证码输入错误", b.Text);
        Assert.Contains("document.referrer", b.Html);
        b.Get("Error/Msg.aspx?ErrorUrl=7");
        Assert.Contains("留言姓名，留言主题和留言内容不能为空", b.Text);
        Assert.Contains("history.go(-1)", b.Html);
    }

    [Fact]
    public void CodeThatIsNotANumberShowsNothing()
    {
        var b = new Browser();
        b.Get("Error/Msg.aspx?ErrorUrl=x");
        Assert.DoesNotContain("错误", b.Text);
        Assert.DoesNotContain("<a ", b.Html);
    }
}
