/*
 * Drives the admin frameset, the admin account and group pages, and logout through a logged-in
 * Browser. Each test checks the outcome both in the returned HTML and in the wan_ tables. Counts
 * the pages must show are read back from the database after the test's own inserts, not fixed in
 * the test, so rows left by other tests do not change the result. Accounts and groups the tests
 * create carry names from Db.Unique and are found again by those names.
 */
using System;
using System.Text.RegularExpressions;
using Site;
using Xunit;

public class AdminFrameTests
{
    [Fact]
    public void FramesetMenuAndDashboard()
    {
        var b = new Browser().LoginAdmin();
        Assert.Contains("name=\"right\"", b.Html);
        Assert.Contains("Admin_Left.aspx", b.Html);
        // A waiting account (State 0) and an unread message to the admin (ToWho=1, State=0) make
        // both counters checked below at least one, so a label that is missing or stuck at zero
        // cannot pass.
        string studio = Db.Unique("frame");
        Db.Execute("insert into wan_Users (UserName,Password,State) values (@p0,'x',0)", studio);
        Db.Execute("insert into wan_LeaveWord (LeaveTitle,LeaveBody,ToWho,UserID,State) values ('t','b',1,0,0)");
        // The expected count is read after the insert, so other tests' unread messages are
        // included; the menu must show the same total.
        int unread = Convert.ToInt32(Db.Scalar("select count(*) from wan_LeaveWord where ToWho=1 and State=0"));
        b.Get("Admin/Admin_Left.aspx");
        // The optional space in each pattern lets the label and its value be separated by one
        // space or none.
        Assert.Matches("管理员： ?admin", b.Text);
        Assert.Matches("新留言： ?" + unread + " 条", b.Text);
        foreach (var page in new[] { "dlb.aspx", "dd.aspx", "ml.aspx", "AdminZuAdd.aspx", "wanPay.aspx", "LoginOut.aspx" })
            Assert.Contains("href=\"" + page + "\"", b.Html);
        b.Get("Admin/Admin_main.aspx");
        int waiting = Convert.ToInt32(Db.Scalar("select count(*) from wan_Users where State=0"));
        // Label2 must show the number of accounts with State 0. If the label is missing, Groups[1]
        // is empty and the comparison fails.
        Assert.Equal(waiting.ToString(), Regex.Match(b.Html, "id=\"Label2\">(\\d+)<").Groups[1].Value);
    }

    [Fact]
    public void AddAdminEditItAndDeleteIt()
    {
        var b = new Browser().LoginAdmin();
        string name = Db.Unique("adm");
        b.Get("Admin/AddAdmin.aspx");
        // ZuLei 1 places the new admin in group 1; Button1 carries the caption of the add button.
        b.Post("AdminName", name, "AdminPass", "secret1", "ZuLei", "1", "Button1", "添加管理员");
        Assert.Contains("添加管理员成功", b.Text);
        // A fresh Browser proves the new account can log in with the password just set, while b
        // keeps the seeded admin's session.
        new Browser().LoginAdmin(name, "secret1");

        b.Get("Admin/AddAdmin.aspx");
        b.Post("AdminName", name, "AdminPass", "other", "ZuLei", "1", "Button1", "添加管理员");
        Assert.Contains("此管理员已经存在", b.Text);

        var id = Db.Scalar("select UserID from wan_Admin where UserName=@p0", name).ToString();
        // With UserID in the query the same page edits. Only the password is posted, and logging
        // in with secret2 then shows it replaced secret1.
        b.Get("Admin/AddAdmin.aspx?UserID=" + id);
        b.Post("AdminPass", "secret2", "Button1", "修改管理员");
        Assert.Contains("修改管理员成功", b.Text);
        new Browser().LoginAdmin(name, "secret2");

        b.Get("Admin/adminmian.aspx");
        // Delet is the delete control in the list row that holds the name. Afterwards no account
        // of that name remains, and the seeded admin's row still shows.
        b.PostBack(b.Target(name, "Delet"));
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wan_Admin where UserName=@p0", name)));
        Assert.Contains(">admin<", b.Html);
    }

    [Fact]
    public void AddGroupWithPermissionsThenDeleteGroupAndItsAdmins()
    {
        var b = new Browser().LoginAdmin();
        string group = Db.Unique("组");
        b.Get("Admin/AdminZuAdd.aspx");
        // RoleList$0 and RoleList$20 are the first and twenty-first permission boxes. Checking
        // them stores RoleNo as the codes wrapped in and separated by commas.
        b.Post(b.Name("RoleName"), group, "RoleList$0", "1000", "RoleList$20", "4000", "btnAdd", "添加管理组");
        Assert.Contains("添加管理组成功", b.Text);
        Assert.Equal(",1000,4000,", Db.Scalar("select RoleNo from wan_Role where RoleName=@p0", group));
        var roleId = Db.Scalar("select RoleID from wan_Role where RoleName=@p0", group).ToString();

        // An admin of that group may open the admin list (4000) but not the games (1003).
        string name = Db.Unique("limited");
        b.Get("Admin/AddAdmin.aspx");
        b.Post("AdminName", name, "AdminPass", "pw", "ZuLei", roleId, "Button1", "添加管理员");
        var limited = new Browser().LoginAdmin(name, "pw");
        limited.Get("Admin/adminmian.aspx");
        Assert.Contains(name, limited.Text);
        limited.Get("Admin/ml.aspx");
        // ml.aspx needs 1003, which this group lacks, so the page sends the limited admin to
        // Error.aspx.
        Assert.EndsWith("/Admin/Error.aspx", limited.Url.AbsolutePath);
        limited.Get("Admin/AdminList.aspx?ID=" + Db.Scalar("select UserID from wan_Admin where UserName=@p0", name));
        Assert.Contains(name + " 管理组 " + group, limited.Text);

        b.Get("Admin/AdminZu.aspx");
        // The group's row in the list must show 1 for the one admin placed in it.
        Assert.Matches(">1<", b.Row(group));
        b.PostBack(b.Target(group, "Delet"));
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wan_Role where RoleName=@p0", group)));
        // Deleting the group also removes the admin assigned to it.
        Assert.Equal(0, Convert.ToInt32(Db.Scalar("select count(*) from wan_Admin where UserName=@p0", name)));
    }

    [Fact]
    public void GroupNeedsAName()
    {
        var b = new Browser().LoginAdmin();
        b.Get("Admin/AdminZuAdd.aspx");
        b.Post(b.Name("RoleName"), "", "btnAdd", "添加管理组");
        Assert.Contains("管理组名称不能为空", b.Text);
    }

    [Fact]
    public void LogOutEndsTheSession()
    {
        string name = Db.Unique("out");
        // The admin is inserted directly, with its password stored as Db.Hash of the one used to
        // log in, in group 1.
        Db.Execute("insert into wan_Admin (UserName,Password,RoleID) values (@p0,@p1,1)", name, Db.Hash("pw"));
        var b = new Browser().LoginAdmin(name, "pw");
        b.Get("Admin/LoginOut.aspx");
        Assert.EndsWith("/Admin/Login.aspx", b.Url.AbsolutePath);
        // Logout must store a real date in LastLogoutTime, not DBNull.
        Assert.IsType<DateTime>(Db.Scalar("select LastLogoutTime from wan_Admin where UserName=@p0", name));
        b.Get("Admin/Admin_main.aspx");
        // After logout the dashboard no longer renders; it answers with a script that sends the
        // top window to the login page.
        Assert.Contains("top.location='Login.aspx'", b.Html);
    }
}
