Imports System
Imports System.Data
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Web
Imports Site
Imports Xunit

''' <summary>
''' The studio user centre (User/, Visual Basic code-behind) driven through the running site by a
''' studio logged in through the front site's login box, on rows each test makes for itself.
''' </summary>
Public Class UserCentreTests

    ''' <summary>
    ''' One studio made by a test: its login name, its practice name, the ids of its wan_Users and
    ''' wan_Practice rows, and a Browser. Tests use the ids to check rows directly and use the
    ''' browser to drive pages as that studio.
    ''' </summary>
    Private Class Studio
        Public Name As String
        Public PracticeName As String
        Public UserID As Integer
        Public PracticeID As Integer
        Public B As New Browser()
    End Class

    ''' <summary>A new studio: wan_Users (State 1) + wan_Practice, and a browser it has logged in with.</summary>
    Private Shared Function NewStudio(Optional password As String = "old123") As Studio
        ' The steps run in a fixed order: the user row must exist before its UserID can be read,
        ' the practice row needs that UserID, and the login comes last so the browser signs in as
        ' a user whose rows are already in place.
        Dim s As New Studio()
        s.Name = Db.Unique("u13")
        ' The practice name is built from the user name. Bill tests address payments to a studio
        ' through this name as PayToName.
        s.PracticeName = "工作室" & s.Name
        ' Db.Hash of the password is stored, while the plain password goes to LoginStudio. Profile
        ' tests later compare the stored column with Db.Hash("old123"), the default.
        Db.Execute("insert wan_Users (UserName,Password,State) values (@p0,@p1,1)", s.Name, Db.Hash(password))
        s.UserID = CInt(Db.Scalar("select UserID from wan_Users where UserName=@p0", s.Name))
        ' Bank id 1, the card number and QQ "10000" are fixed here. PayoutAccountIsShownAndChanged
        ' and ProfileIsShownAndSavedWithoutAPasswordChange read them back from the forms.
        Db.Execute("insert wan_Practice (UserID,PracticeName,AddressID,BankID,PracticeBCardID,PracticeRealName,PracticeQQ) values (@p0,@p1,1,1,'6222000011112222','张三','10000')", s.UserID, s.PracticeName)
        s.PracticeID = CInt(Db.Scalar("select PracticeID from wan_Practice where UserID=@p0", s.UserID))
        s.B.LoginStudio(s.Name, password)
        Return s
    End Function

    ''' <summary>The postback target of link button <paramref name="id"/> in the grid row showing <paramref name="text"/>.</summary>
    Private Shared Function RowButton(b As Browser, text As String, id As String) As String
        ' Each non-greedy match runs from one <tr> to the next </tr>. Singleline lets the match
        ' cross the line breaks inside a row.
        For Each row As Match In Regex.Matches(b.Html, "<tr>.*?</tr>", RegexOptions.Singleline)
            ' Decoding first lets the search text match characters that the page wrote as
            ' entities.
            Dim decoded As String = HttpUtility.HtmlDecode(row.Value)
            If decoded.Contains(text) Then
                ' The id must be the last $-separated part of the postback target, so a target
                ' such as "...$ctl02$S_Delete" yields that whole target. Only the first row that
                ' shows the text and has such a button is used.
                Dim m As Match = Regex.Match(decoded, "__doPostBack\('([^']*\$" & id & ")'")
                If m.Success Then Return m.Groups(1).Value
            End If
        Next
        ' A missing row or button fails the test here, not at a later postback to an empty target.
        Throw New InvalidOperationException("no " & id & " in a row showing " & text)
    End Function

    ''' <summary>The text of the element with this id (a Label's span).</summary>
    Private Shared Function Label(b As Browser, id As String) As String
        ' When no span with exactly this id exists, Groups(1).Value is "". A missing label
        ' therefore reads the same as an empty one.
        Return HttpUtility.HtmlDecode(Regex.Match(b.Html, "<span id=""" & id & """[^>]*>(.*?)</span>", RegexOptions.Singleline).Groups(1).Value)
    End Function

    ''' <summary>
    ''' A single shared generator lets successive Pay calls draw from one sequence rather than from
    ''' new generators seeded in the same instant.
    ''' </summary>
    Private Shared ReadOnly Rnd As New Random()

    ''' <summary>
    ''' Pay inserts a payment of 88 to payTo with a random nine-digit order number as BusinessID,
    ''' dated daysAgo days before now. For example, daysAgo 3 gives a PayTime three days back, which
    ''' the by-day search looks for. The number is returned so tests can find it as a cell's whole
    ''' text, "&gt;number&lt;".
    ''' </summary>
    Private Shared Function Pay(payTo As String, Optional daysAgo As Integer = 0) As Integer
        Dim order As Integer = Rnd.Next(100000000, 999999999)
        Db.Execute("insert wan_Pay (BusinessID,BankID,PayName,Money,PayToName,PayTime) values (@p0,1,'admin',88,@p1,@p2)", order, payTo, DateTime.Now.AddDays(-daysAgo))
        Return order
    End Function

    ' ---- frame, home, login ----

    <Theory>
    <InlineData("User/User_index.aspx")>
    <InlineData("User/UserSite.aspx")>
    Public Sub LogoutExpiresTheLoginCookie(page As String)
        ' The frame page and the home page each carry an "out" control. After it posts back, the
        ' cookie jar must hold no UserName cookie for the site root.
        Dim s = NewStudio()
        s.B.Get(page)
        s.B.PostBack("out")
        Assert.Contains("成功退出本系统", s.B.Html)
        Assert.Null(s.B.Cookies.GetCookies(Browser.Root)("UserName"))
    End Sub

    <Fact>
    Public Sub FrameLinksEveryPageAndEachOpens()
        Dim s = NewStudio()
        s.B.Get("User/User_index.aspx")
        ' Only plain word.aspx hrefs are taken, in page order. Assert.Equal compares order as
        ' well, so the menu sequence is pinned.
        Dim pages = Regex.Matches(s.B.Html, "href=""(\w+\.aspx)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
        Assert.Equal({"UserSite.aspx", "UserEdit.aspx", "Announcement.aspx", "AnnouncementAdd.aspx", "UserBills.aspx", "UserManage.aspx", "UserManageSend.aspx", "GameDataSum.aspx", "UserQuestion.aspx"}, pages)
        ' UserSite.aspx is the page the frame opens by default.
        Assert.Contains("<iframe name=""main"" src=""UserSite.aspx""", s.B.Html)
        ' Every linked page is opened with the same logged-in browser and must not answer with the
        ' timeout alert.
        For Each p In pages
            s.B.Get("User/" & p)
            Assert.DoesNotContain("用户登录超时", s.B.Html)
        Next
    End Sub

    <Fact>
    Public Sub WithoutLoginThePageSendsTheVisitorHome()
        ' A fresh browser carries no cookies, so it has no login.
        Dim b As New Browser()
        b.Get("User/UserSite.aspx")
        Assert.Contains("alert('用户登录超时", b.Html)
        Assert.Contains("window.parent.location.href='../Default.aspx'", b.Html)
        Assert.DoesNotContain("<form", b.Html) ' nothing of the page itself follows
        Dim s = NewStudio()
        Dim forged As New Browser()
        ' This cookie names a real studio but was never issued by a login. The page must still
        ' refuse it, so a name alone does not pass the login check.
        forged.Cookies.SetCookies(Browser.Root, "UserName=" & s.Name & "; path=/") ' a cookie no login signed
        forged.Get("User/UserSite.aspx")
        Assert.Contains("alert('用户登录超时", forged.Html)
        Assert.DoesNotContain(s.Name, forged.Html)
    End Sub

    <Fact>
    Public Sub HomeShowsNameOrdersUnreadMessagesAndSiteContacts()
        Dim s = NewStudio()
        ' Two orders for this practice give the expected baodan count of 2.
        For i = 1 To 2
            Db.Execute("insert wan_Business (GameID,PracticeID,PracticeName) values (1,@p0,@p1)", s.PracticeID, s.PracticeName)
        Next
        ' Only a and b have both ToWho 0 and State 0. The expected liuyan of 2 shows that c (State
        ' 1, already read) and d (ToWho 1) are not counted.
        Db.Execute("insert wan_LeaveWord (LeaveTitle,ToWho,State,UserID) values ('a',0,0,@p0),('b',0,0,@p0),('c',0,1,@p0),('d',1,0,@p0)", s.UserID)
        s.B.Get("User/UserSite.aspx")
        Assert.Equal(s.Name, Label(s.B, "UserName"))
        Assert.Equal("2", Label(s.B, "baodan"))
        Assert.Equal("2", Label(s.B, "liuyan"))
        ' The expected contacts are read from the first wan_Company row, not fixed in the test.
        Dim company = Db.Table("select CompanyPhone,CompanyEmail,CompanyQQ from wan_Company").Rows(0)
        Assert.Equal(company(0).ToString(), Label(s.B, "dianhua"))
        Assert.Equal(company(1).ToString(), Label(s.B, "email"))
        Assert.Equal(company(2).ToString(), Label(s.B, "qq"))
        ' The trailing quote makes the id match whole, so for example PracticeID 12 cannot match a
        ' link to 123.
        Assert.Contains("../DLPage.aspx?ID=" & s.PracticeID & """", s.B.Html)
    End Sub

    ' ---- notices ----

    <Fact>
    Public Sub PublishingANoticeStoresItForTheStudio()
        Dim s = NewStudio()
        Dim title = Db.Unique("公告")
        s.B.Get("User/AnnouncementAdd.aspx")
        ' Post takes name/value pairs. The title is sent with "<'>" added, but the stored row is
        ' looked up by the bare title, so those characters must be removed. The body's "<p>" must
        ' be kept, which the like '<p>%' check enforces.
        s.B.Post("Title", title & "<'>", "xinxi", "<p>本工作室即日起承接各类游戏代练业务，欢迎联系。</p>", "gonggao", "发布公告")
        ' A successful publish redirects to the shared result page with id 8.
        Assert.Equal("/User/UserErr.aspx?id=8", s.B.Url.PathAndQuery)
        Assert.Contains("公告发布成功", s.B.Text)
        Assert.Equal(1, CInt(Db.Scalar("select count(*) from wan_PrNotice where NoticeTitle=@p0 and UserID=@p1 and NoticeBody like '<p>%'", title, s.UserID)))
    End Sub

    <Fact>
    Public Sub ANoticeBodyUnderTwentyOneCharactersIsRefused()
        Dim s = NewStudio()
        Dim title = Db.Unique("短公告")
        s.B.Get("User/AnnouncementAdd.aspx")
        ' A three-character body must be refused with the minimum-length message, and no row may
        ' be stored under the title.
        s.B.Post("Title", title, "xinxi", "太短了", "gonggao", "发布公告")
        Assert.Contains("公告正文至少10个汉字", s.B.Html)
        Assert.Equal(0, CInt(Db.Scalar("select count(*) from wan_PrNotice where NoticeTitle=@p0", title)))
    End Sub

    <Fact>
    Public Sub NoticeListShowsOwnNoticesNewestFirstAndDeletesOne()
        Dim s = NewStudio(), other = NewStudio()
        Dim first = Db.Unique("旧"), second = Db.Unique("新"), foreign = Db.Unique("他人")
        ' Three rows go in with one insert: second is inserted after first, and foreign belongs to
        ' the other studio.
        Db.Execute("insert wan_PrNotice (UserID,NoticeTitle,NoticeBody) values (@p0,@p1,'x'),(@p0,@p2,'x'),(@p3,@p4,'x')", s.UserID, first, second, other.UserID, foreign)
        s.B.Get("User/Announcement.aspx")
        ' The newer notice must appear earlier in the page than the older one.
        Assert.True(s.B.Html.IndexOf(second) < s.B.Html.IndexOf(first))
        Assert.DoesNotContain(foreign, s.B.Html)
        ' The delete is triggered through that row's own S_Delete link button.
        s.B.PostBack(RowButton(s.B, first, "S_Delete"))
        Assert.DoesNotContain(first, s.B.Html)
        Assert.Contains(second, s.B.Html)
        Assert.Equal(0, CInt(Db.Scalar("select count(*) from wan_PrNotice where NoticeTitle=@p0", first)))
    End Sub

    <Fact>
    Public Sub EditingANoticeOpensItAndSavesTheChange()
        Dim s = NewStudio()
        Dim title = Db.Unique("改前"), changed = Db.Unique("改后")
        ' The body is a seven-character phrase repeated three times, 21 characters in all, so it
        ' is not rejected as too short when the edit is saved.
        Db.Execute("insert wan_PrNotice (UserID,NoticeTitle,NoticeBody) values (@p0,@p1,'原来的公告正文原来的公告正文原来的公告正文')", s.UserID, title)
        Dim id = CInt(Db.Scalar("select NoticeID from wan_PrNotice where NoticeTitle=@p0", title))
        s.B.Get("User/Announcement.aspx")
        s.B.PostBack(RowButton(s.B, title, "S_Edit"))
        Assert.Equal("/User/AnnouncementAdd.aspx?id=" & id, s.B.Url.PathAndQuery)
        ' The edit page opens with the notice's current title and body already filled into the
        ' form.
        Assert.Equal(title, s.B.Form()("Title"))
        Assert.Contains("原来的公告正文", s.B.Form()("xinxi"))
        s.B.Post("Title", changed, "gonggao", "修改公告")
        Assert.Equal("/User/UserErr.aspx?id=9", s.B.Url.PathAndQuery)
        Assert.Equal(changed, Db.Scalar("select NoticeTitle from wan_PrNotice where NoticeID=@p0", id).ToString())
        Dim other = NewStudio(), foreign = Db.Unique("他人")
        Db.Execute("insert wan_PrNotice (UserID,NoticeTitle,NoticeBody) values (@p0,@p1,'别人的公告正文别人的公告正文别人的公告正文')", other.UserID, foreign)
        Dim foreignId = CInt(Db.Scalar("select NoticeID from wan_PrNotice where NoticeTitle=@p0", foreign))
        ' The notice id in the address belongs to the other studio. After a save attempt, its
        ' stored title must still be the original one.
        s.B.Get("User/AnnouncementAdd.aspx?id=" & foreignId) ' another studio's notice is not this studio's to change
        s.B.Post("Title", changed, "gonggao", "修改公告")
        Assert.Equal(foreign, Db.Scalar("select NoticeTitle from wan_PrNotice where NoticeID=@p0", foreignId).ToString())
    End Sub

    <Fact>
    Public Sub NoticePagerMovesAndClampsTheTypedPage()
        Dim s = NewStudio()
        Dim tag = Db.Unique("页")
        For i = 1 To 12
            ' Two-digit suffixes keep the tags distinct as substrings. For example, "-01" is not
            ' part of "-12", whereas "-1" would also match "-12".
            Db.Execute("insert wan_PrNotice (UserID,NoticeTitle,NoticeBody) values (@p0,@p1,'x')", s.UserID, tag & "-" & i.ToString("00"))
        Next
        s.B.Get("User/Announcement.aspx")
        ' There are twelve notices, listed newest first. The first page shows -12 but not -02; -02
        ' and -01 fall to page 2.
        Assert.Contains(tag & "-12", s.B.Html)
        Assert.DoesNotContain(tag & "-02", s.B.Html)
        s.B.PostBack("P_xia")
        Assert.Contains(tag & "-01", s.B.Html)
        Assert.DoesNotContain(tag & "-12", s.B.Html)
        ' Twelve rows give a page count of 2, and P_xia moved to that page.
        Assert.Contains("当前为2页 共2页", s.B.Text)
        ' A non-numeric page number lands on page 1. A page beyond the count, such as 9, is
        ' clamped to the last page, 2.
        s.B.Post("TOGO_text", "abc", "TOGO", "GO")
        Assert.Contains("当前为1页", s.B.Text)
        s.B.Post("TOGO_text", "9", "TOGO", "GO")
        Assert.Contains("当前为2页", s.B.Text)
    End Sub

    ' ---- game share ----

    <Fact>
    Public Sub GameShareIsEachGamesPartOfAllPlays()
        Dim s = NewStudio()
        Dim game = Db.Unique("游戏")
        ' The new game has 30 plays. Other games' rows stay in the table, so the expected share is
        ' computed from the live total.
        Db.Execute("insert wan_Game (GameName,GameNum) values (@p0,30)", game)
        s.B.Get("User/GameDataSum.aspx")
        Dim total = CDbl(Db.Scalar("select sum(GameNum) from wan_Game"))
        ' Captures the text of the first span whose id contains "bi" that follows the game's name.
        ' Singleline lets the match cross lines within the row.
        Dim row = Regex.Match(s.B.Html, Regex.Escape(game) & ".*?<span id=""[^""]*bi[^""]*"">([^<]*)</span>", RegexOptions.Singleline)
        ' For example, a total of 120 gives 30 * 100 / 120 = 25, which is expected as "25.00%".
        Assert.Equal((30 * 100 / total).ToString("0.00") & "%", row.Groups(1).Value)
        ' The same percentage must also appear as a width inside the matched row text.
        Assert.Contains("width:" & row.Groups(1).Value, row.Value)
    End Sub

    ' ---- bills ----

    <Fact>
    Public Sub BillsListThePaymentsMadeToTheStudio()
        Dim s = NewStudio(), other = NewStudio()
        ' c is paid to the other studio's practice name and must not appear among this studio's
        ' bills.
        Dim a = Pay(s.PracticeName), b = Pay(s.PracticeName), c = Pay(other.PracticeName)
        s.B.Get("User/UserBills.aspx")
        Assert.Contains(">" & a & "<", s.B.Html)
        Assert.Contains(">" & b & "<", s.B.Html)
        Assert.DoesNotContain(">" & c & "<", s.B.Html)
    End Sub

    <Fact>
    Public Sub BillsSearchByOrderNumberAndByDay()
        Dim s = NewStudio()
        Dim today = Pay(s.PracticeName), older = Pay(s.PracticeName, 3)
        s.B.Get("User/UserBills.aspx")
        ' A search by today's order number must show only that payment.
        s.B.Post("ddno", today.ToString(), "Button2", "按订单号查询")
        Assert.Contains(">" & today & "<", s.B.Html)
        Assert.DoesNotContain(">" & older & "<", s.B.Html)
        ' The hidd field is posted under the form name s.B.Name returns for it. The date is the
        ' day three days back, the day on which older was recorded.
        s.B.Post(s.B.Name("hidd"), DateTime.Today.AddDays(-3).ToString("yyyy-MM-dd"), "Button1", "按日期查询")
        Assert.Contains(">" & older & "<", s.B.Html)
        Assert.DoesNotContain(">" & today & "<", s.B.Html)
        ' Showing all again must bring back both payments.
        s.B.Post("list_all", "显示全部")
        Assert.Contains(">" & today & "<", s.B.Html)
        Assert.Contains(">" & older & "<", s.B.Html)
        ' An order number containing a letter must be refused with the digits-only message.
        s.B.Post("ddno", "12a", "Button2", "按订单号查询")
        Assert.Contains("订单号必须是数字", s.B.Html)
    End Sub

    <Fact>
    Public Sub DeletingABillRemovesOnlyThatOne()
        Dim s = NewStudio()
        Dim a = Pay(s.PracticeName), b = Pay(s.PracticeName)
        s.B.Get("User/UserBills.aspx")
        ' ">" & a & "<" picks the row where a is a cell's whole text, not just a substring of
        ' another number.
        s.B.PostBack(RowButton(s.B, ">" & a & "<", "DataDelete"))
        Assert.Equal(0, CInt(Db.Scalar("select count(*) from wan_Pay where BusinessID=@p0", a)))
        Assert.Equal(1, CInt(Db.Scalar("select count(*) from wan_Pay where BusinessID=@p0", b)))
        Assert.DoesNotContain(">" & a & "<", s.B.Html)
    End Sub

    <Fact>
    Public Sub PayoutAccountIsShownAndChanged()
        Dim s = NewStudio()
        s.B.Get("User/UserBills.aspx")
        ' The form opens with the bank id and card number that NewStudio stored.
        Assert.Equal("1", s.B.Form()("DropDownList1"))
        Assert.Equal("6222000011112222", s.B.Form()("CardID"))
        Assert.Equal("张三", s.B.Form()("CardName"))
        ' Option returns the option value for the given text. That value is what the saved BankID
        ' is compared against.
        Dim bank = s.B.Option("DropDownList1", "招商银行")
        s.B.Post("DropDownList1", bank, "CardID", "6222999988887777", "Button3", "修改收款帐号")
        Assert.Equal("/User/UserErr.aspx?id=4", s.B.Url.PathAndQuery)
        Dim row = Db.Table("select BankID,PracticeBCardID from wan_Practice where UserID=@p0", s.UserID).Rows(0)
        Assert.Equal(bank, row(0).ToString())
        Assert.Equal("6222999988887777", row(1).ToString())
        Dim newBank = Db.Unique("银行")
        ' Bank 91 is added with a new name. The saved BankID must come from the chosen option's
        ' value, not from its position in the list. The Finally block removes the row whether the
        ' assertions pass or fail.
        Db.Execute("insert wan_Bank (BankID,BankName) values (91,@p0)", newBank) ' ids need not run on from the list's order
        Try
            s.B.Get("User/UserBills.aspx")
            ' The card is sent as "<6222>" and must be stored as 6222, with the angle brackets
            ' removed.
            s.B.Post("DropDownList1", s.B.Option("DropDownList1", newBank), "CardID", "<6222>", "Button3", "修改收款帐号")
            row = Db.Table("select BankID,PracticeBCardID from wan_Practice where UserID=@p0", s.UserID).Rows(0)
            Assert.Equal("91", row(0).ToString())
            Assert.Equal("6222", row(1).ToString())
        Finally
            Db.Execute("delete from wan_Bank where BankID=91")
        End Try
    End Sub

    ' ---- profile ----

    <Fact>
    Public Sub ProfileIsShownAndSavedWithoutAPasswordChange()
        Dim s = NewStudio()
        s.B.Get("User/UserEdit.aspx")
        ' The userid label shows the PracticeID, not the UserID.
        Assert.Equal(s.PracticeID.ToString(), Label(s.B, "userid"))
        Assert.Equal(s.PracticeName, Label(s.B, "username"))
        Assert.Equal("10000", s.B.Form()("oicq"))
        Dim region = s.B.Option("szqy", "上海")
        ' No password fields are posted. The QQ "<55555>" must lose its brackets, while the
        ' intro's "<p>" tags are kept.
        s.B.Post("szqy", region, "oicq", "<55555>", "dlbjs", "专业代练", "xijs", "<p>详细介绍</p>", "youjian", "a@b.cn", "Button1", "保存修改")
        Assert.Equal("/User/UserErr.aspx?id=3", s.B.Url.PathAndQuery)
        Dim row = Db.Table("select AddressID,PracticeQQ,PracticeSimple,PracticeIntro,PracticeEmail from wan_Practice where UserID=@p0", s.UserID).Rows(0)
        ' The expected values are listed in the select's column order.
        Assert.Equal({region, "55555", "专业代练", "<p>详细介绍</p>", "a@b.cn"}, row.ItemArray.Select(Function(v) v.ToString()).ToArray())
        Assert.Equal(Db.Hash("old123"), Db.Scalar("select Password from wan_Users where UserID=@p0", s.UserID).ToString())
    End Sub

    <Fact>
    Public Sub PasswordChangesOnlyWithTheRightOldPassword()
        Dim s = NewStudio()
        s.B.Get("User/UserEdit.aspx")
        ' A wrong old password must go to result id 1 and leave the stored hash unchanged.
        s.B.Post("jiumm", "wrong1", "xmm", "new456", "cxmm", "new456", "Button1", "保存修改")
        Assert.Equal("/User/UserErr.aspx?id=1", s.B.Url.PathAndQuery)
        Assert.Contains("输入原密码错误", s.B.Text)
        Assert.Equal(Db.Hash("old123"), Db.Scalar("select Password from wan_Users where UserID=@p0", s.UserID).ToString())
        s.B.Get("User/UserEdit.aspx")
        s.B.Post("jiumm", "old123", "xmm", "new456", "cxmm", "new456", "oicq", "66666", "Button1", "保存修改")
        Assert.Equal("/User/UserErr.aspx?id=2", s.B.Url.PathAndQuery) ' the new password stays out of the address
        Assert.Contains("请记忆新密码：new456", s.B.Text)
        ' The password and the QQ change are both saved by the same post.
        Assert.Equal(Db.Hash("new456"), Db.Scalar("select Password from wan_Users where UserID=@p0", s.UserID).ToString())
        Assert.Equal("66666", Db.Scalar("select PracticeQQ from wan_Practice where UserID=@p0", s.UserID).ToString())
    End Sub

    <Fact>
    Public Sub LogoUploadStoresAThumbnail()
        Dim s = NewStudio()
        s.B.Get("User/UserEdit.aspx")
        Dim gif As Byte() = {&H47, &H49, &H46, &H38, &H39, &H61, 1, 0, 1, 0, &H80, 0, 0, &HFF, &HFF, &HFF, 0, 0, 0, &H21, &HF9, 4, 1, 0, 0, 0, 0, &H2C, 0, 0, 0, 0, 1, 0, 1, 0, 0, 2, 2, &H44, 1, 0, &H3B}
        ' The bytes are sent as the file in field userup, with uptu holding a browser-style path
        ' and the save button pressed.
        s.B.Upload("userup", "logo.gif", "image/gif", gif, "uptu", "C:\fakepath\logo.gif", "Button1", "保存修改")
        Assert.Equal("/User/UserErr.aspx?id=3", s.B.Url.PathAndQuery)
        Dim url = Db.Scalar("select PracticeUrl from wan_Practice where UserID=@p0", s.UserID).ToString()
        ' The stored path is rooted with a backslash: \Picture\x_ followed by digits and .gif.
        Assert.Matches("^\\Picture\\x_\d+\.gif$", url)
        Using client As New WebClient()
            ' Turning backslashes into slashes and trimming the leading slash makes the path
            ' resolve under Browser.Root. A non-empty download shows the site serves the saved
            ' file.
            Assert.NotEmpty(client.DownloadData(New Uri(Browser.Root, url.Replace("\", "/").TrimStart("/"c))))
        End Using
        ' This path climbs from the test's base directory to the web folder. The saved file is
        ' deleted there so the test leaves nothing behind.
        Dim saved = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../web" & url.Replace("\", "/"))
        If File.Exists(saved) Then File.Delete(saved)
        s.B.Get("User/UserEdit.aspx") ' a file not named as a picture is not taken, whatever its type says
        s.B.Upload("userup", "logo.txt", "image/gif", gif, "uptu", "C:\fakepath\logo.txt", "Button1", "保存修改")
        Assert.DoesNotMatch("^\\Picture\\", Db.Scalar("select PracticeUrl from wan_Practice where UserID=@p0", s.UserID).ToString())
    End Sub

    ' ---- messages ----

    <Theory>
    <InlineData(1, "输入原密码错误", "javascript:window.history.go(-1);")>
    <InlineData(2, "请记忆新密码：", "javascript:window.history.go(-1);")>
    <InlineData(3, "修改代练吧信息成功", "javascript:window.history.go(-1);")>
    <InlineData(4, "修改当前使用汇款帐号成功", "javascript:window.history.go(-1);")>
    <InlineData(5, "未知错误", "javascript:window.history.go(-1);")>
    <InlineData(6, "回复留言成功", "UserManage.aspx")>
    <InlineData(7, "信息发送成功", "UserManageSend.aspx")>
    <InlineData(8, "公告发布成功", "AnnouncementAdd.aspx")>
    <InlineData(9, "公告修改成功", "javascript:window.history.go(-1);")>
    <InlineData(0, "系统出现未知错误", "javascript:window.history.go(-1);")>
    Public Sub ResultPageShowsTheMessageAndTheWayOn(id As Integer, message As String, link As String)
        Dim b As New Browser()
        ' The browser has no login, so the result page is checked on its own. The mm value carries
        ' markup.
        b.Get("User/UserErr.aspx?id=" & id & "&mm=<<abc>>")
        Assert.Contains(message, b.Text)
        Assert.DoesNotContain("abc", b.Text) ' the new password comes from the session, never from the address
        ' Ids 6 to 8 lead on to their own pages, while the rest go back one step in history.
        Assert.Contains("id=""zhuanxiang"" href=""" & link & """", b.Html)
    End Sub

    <Fact>
    Public Sub SendingAMessageStoresItForTheSite()
        Dim s = NewStudio()
        Dim title = Db.Unique("来信")
        s.B.Get("User/UserManageSend.aspx")
        ' The body includes <b> tags. It must be stored as "请问b结算/b什么时候到账", with only the angle
        ' brackets removed.
        s.B.Post("Title", title, "xinxi", "请问<b>结算</b>什么时候到账", "gonggao", "发送信息")
        Assert.Equal("/User/UserErr.aspx?id=7", s.B.Url.PathAndQuery)
        Dim row = Db.Table("select ToWho,UserID,LeaveBody,State from wan_LeaveWord where LeaveTitle=@p0", title).Rows(0)
        Assert.Equal({"1", s.UserID.ToString(), "请问b结算/b什么时候到账", "0"}, row.ItemArray.Select(Function(v) v.ToString()).ToArray())
        ' The message must then be visible to a site administrator on ly.aspx.
        Dim admin = New Browser().LoginAdmin()
        admin.Get("Admin/ly.aspx")
        Assert.Contains(title, admin.Html)
    End Sub

    <Fact>
    Public Sub MessageBoxListsSentAndReceivedAndDeletesOwn()
        Dim s = NewStudio()
        Dim sent = Db.Unique("发出"), got = Db.Unique("收到")
        For i = 1 To 10
            ' Ten older received messages, a day back and already read, are added so that the
            ' received list runs past one page.
            Db.Execute("insert wan_LeaveWord (LeaveTitle,ToWho,UserID,State,LeaveTime) values ('早先的通知',0,@p0,1,@p1)", s.UserID, Now.AddDays(-1))
        Next
        ' sent (ToWho 1) goes from the studio, and got (ToWho 0) comes to it.
        Db.Execute("insert wan_LeaveWord (LeaveTitle,ToWho,UserID,IsReply) values (@p0,1,@p2,1),(@p1,0,@p2,0)", sent, got, s.UserID)
        s.B.Get("User/UserManage.aspx")
        ' The sent list holds only sent, so the page-jump button is disabled.
        Assert.Matches("<input[^>]*name=""TOGO""[^>]*disabled", s.B.Html) ' one page
        Assert.Contains(sent, s.B.Html)
        Assert.DoesNotContain(got, s.B.Html)
        ' In the sent list, the studio's own name is shown as the sender.
        Assert.Contains(s.Name, s.B.Text)
        s.B.PostBack("shou")
        Assert.Contains(got, s.B.Html)
        Assert.DoesNotContain(sent, s.B.Html)
        ' Ten older messages plus got make 11 received rows, which is more than one page, so the
        ' jump button is enabled.
        Assert.DoesNotMatch("<input[^>]*name=""TOGO""[^>]*disabled", s.B.Html) ' two pages
        Assert.Contains("img/folder.gif", s.B.Html)
        ' Received messages show the company's name as the sender.
        Assert.Contains(Db.Scalar("select CompanyName from wan_Company").ToString(), s.B.Text)
        Dim id = Db.Scalar("select LeaveID from wan_LeaveWord where LeaveTitle=@p0", got)
        Assert.Contains("UserManageShow.aspx?id=" & id.ToString(), s.B.Html)
        s.B.PostBack(RowButton(s.B, got, "S_Delete"))
        Assert.Equal(0, CInt(Db.Scalar("select count(*) from wan_LeaveWord where LeaveTitle=@p0", got)))
        Assert.DoesNotContain(got, s.B.Html)
        Db.Execute("delete from wan_Users where UserID=@p0", s.UserID) ' the studio is removed while it is signed in
        ' These postbacks run after the user row is gone, and nothing further is asserted about
        ' their pages.
        s.B.PostBack("shou")
        s.B.PostBack("send")
    End Sub

    <Fact>
    Public Sub ReadingASiteMessageMarksItReadAndTheReplyIsSaved()
        Dim s = NewStudio()
        Dim title = Db.Unique("通知")
        ' This message is addressed to the studio (ToWho 0) with no State set. The assertion after
        ' opening it expects State 1.
        Db.Execute("insert wan_LeaveWord (LeaveTitle,LeaveBody,ToWho,UserID) values (@p0,'请 核对账户',0,@p1)", title, s.UserID)
        Dim id = Db.Scalar("select LeaveID from wan_LeaveWord where LeaveTitle=@p0", title)
        s.B.Get("User/UserManageShow.aspx?id=" & id.ToString())
        Assert.Equal(title, Label(s.B, "LeaveTitle"))
        ' For a site message, the sender shown is the company's name.
        Assert.Equal(Db.Scalar("select CompanyName from wan_Company").ToString(), Label(s.B, "NickName"))
        Assert.Equal(1, CInt(Db.Scalar("select State from wan_LeaveWord where LeaveID=@p0", id)))
        ' The reply "<ok>" must be stored as "ok", with IsReply 1, and lead to result id 6.
        s.B.Post("ReplyContent", "已核对<ok>", "reixinxi", "回复")
        Assert.Equal("/User/UserErr.aspx?id=6", s.B.Url.PathAndQuery)
        Dim row = Db.Table("select IsReply,ReplyContent from wan_LeaveWord where LeaveID=@p0", id).Rows(0)
        Assert.Equal(1, CInt(row(0)))
        Assert.Equal("已核对ok", row(1).ToString())
        Dim other = NewStudio(), foreign = Db.Unique("他人的信")
        Db.Execute("insert wan_LeaveWord (LeaveTitle,LeaveBody,ToWho,UserID) values (@p0,'别人的内容',0,@p1)", foreign, other.UserID)
        Dim foreignId = Db.Scalar("select LeaveID from wan_LeaveWord where LeaveTitle=@p0", foreign)
        s.B.Get("User/UserManageShow.aspx?id=" & foreignId.ToString()) ' another studio's message is not shown
        Assert.DoesNotContain(foreign, s.B.Html)
        s.B.Post("ReplyContent", "不是我的", "reixinxi", "回复") ' nor answered
        row = Db.Table("select IsReply,State,ReplyContent from wan_LeaveWord where LeaveID=@p0", foreignId).Rows(0)
        ' The other studio's row must stay unread and unreplied. A null or empty ReplyContent both
        ' read as "" here.
        Assert.Equal({"0", "0", ""}, row.ItemArray.Select(Function(v) v.ToString()).ToArray())
    End Sub

    <Fact>
    Public Sub OwnSentMessageShowsWithoutAReplyButton()
        Dim s = NewStudio()
        Dim title = Db.Unique("我发的")
        ' ToWho 1 makes this a message the studio sent itself.
        Db.Execute("insert wan_LeaveWord (LeaveTitle,ToWho,UserID) values (@p0,1,@p1)", title, s.UserID)
        Dim id = Db.Scalar("select LeaveID from wan_LeaveWord where LeaveTitle=@p0", title)
        s.B.Get("User/UserManageShow.aspx?id=" & id.ToString())
        Assert.Equal(s.Name, Label(s.B, "NickName"))
        ' Opening one's own sent message disables the reply button and, as the next check shows,
        ' leaves State at 0.
        Assert.Matches("<input[^>]*name=""reixinxi""[^>]*disabled", s.B.Html)
        Assert.Equal(0, CInt(Db.Scalar("select State from wan_LeaveWord where LeaveID=@p0", id)))
    End Sub

    <Fact>
    Public Sub ANonNumericMessageIdShowsNoMessage()
        Dim s = NewStudio()
        ' "1or1" is not a number, so no message may be loaded.
        s.B.Get("User/UserManageShow.aspx?id=1or1")
        ' Label also returns "" when the span is absent, so either an empty or a missing label
        ' passes.
        Assert.Equal("", Label(s.B, "LeaveTitle"))
        Assert.Equal("", Label(s.B, "NickName"))
    End Sub

    ' ---- helps ----

    <Fact>
    Public Sub HelpsForStudiosAreListed()
        Dim s = NewStudio()
        Dim mine = Db.Unique("帮助"), forCustomers = Db.Unique("顾客帮助")
        For i = 1 To 10
            ' Ten studio helps (ToWho 1) are suffixed -1 to -10. The next insert adds mine for
            ' studios and forCustomers for customers (ToWho 0).
            Db.Execute("insert wan_Help (HelpTitle,HelpBody,ToWho) values (@p0,'x',1)", mine & "-" & i)
        Next
        Db.Execute("insert wan_Help (HelpTitle,HelpBody,ToWho) values (@p0,'怎样接单',1),(@p1,'x',0)", mine, forCustomers)
        s.B.Get("User/UserQuestion.aspx")
        Assert.Contains(mine, s.B.Html)
        Assert.Contains("怎样接单", s.B.Html)
        Assert.DoesNotContain(forCustomers, s.B.Html)
        s.B.Post("TOGO_text", "2", "TOGO", "GO") ' newest first: the eleventh is on page 2
        Assert.Contains("当前为2页", s.B.Html)
        ' The "<" after "-1" stops "-10" from matching, so this finds the help suffixed -1 on page
        ' 2.
        Assert.Contains(mine & "-1<", s.B.Html)
        ' Every suffixed title begins with mine, so only ">" & mine & "<" identifies the
        ' unsuffixed help as a whole cell. It must not be on page 2.
        Assert.DoesNotContain(">" & mine & "<", s.B.Html)
    End Sub
End Class
