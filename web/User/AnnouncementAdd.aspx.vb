Imports System.Configuration
Imports System.Data.SqlClient
Imports CuteEditor

Partial Class User_AnnouncementAdd
    Inherits System.Web.UI.Page

    '实例化对象
    Dim User_Cookie As New UserSite
    Dim cmd As New SqlCommand
    Dim reader As SqlDataReader

    ''' <summary>
    ''' On the first request with an id in the query string, loads that notice's title and body into
    ''' the form and changes the button caption so that gonggao_Click runs in update mode.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        User_Cookie.OutTime()
        If Not IsPostBack Then
            Dim id As String = Request.QueryString("id")
            If Trim(id) <> "" Then
                Dim Connection As New SqlConnection(ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString)
                If Connection.State = ConnectionState.Closed Then Connection.Open()
                cmd.CommandText = "select NoticeTitle,NoticeBody from wan_PrNotice where NoticeID=@NoticeID"
                cmd.Parameters.AddWithValue("@NoticeID", id)
                cmd.Connection = Connection
                reader = cmd.ExecuteReader()
                ' Only the first matching row is read; its title and body fill the two fields.
                reader.Read()
                Title.Text = reader(0).ToString
                xinxi.Text = reader(1).ToString
                ' The button caption acts as the mode flag: gonggao_Click compares it with this
                ' text to choose update over insert.
                gonggao.Text = "修改公告"
                reader.Close()
                If Connection.State = ConnectionState.Open Then Connection.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the body length, strips characters from the title, looks up the current user's ID,
    ''' then either updates the notice (only when that user owns it) or inserts a new one, and
    ''' redirects to a result page.
    ''' </summary>
    Protected Sub gonggao_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles gonggao.Click
        '过滤特殊字符
        Dim Connection As New SqlConnection(ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString)
        If Connection.State = ConnectionState.Closed Then Connection.Open()
        cmd.Connection = Connection
        Dim NoticeBody, NoticeTitle As String
        NoticeTitle = Title.Text.Trim
        NoticeBody = xinxi.Text.Trim

        ' Len counts characters, so the trimmed body needs at least 21; a 20-character body shows
        ' the alert and nothing is written.
        If Len(NoticeBody) < 21 Then
            Response.Write("<script language='javascript'>alert('公告正文至少10个汉字，请重新输入！')</script>")
        Else

            ' Each of <, > and ' is removed from the title only, so "a<b>'c" becomes "abc"; the
            ' body is not filtered.
            Dim filterchar As String = "<,>,'"
            Dim i As Integer
            Dim Str_arr As Object = Split(filterchar, ",")
            For i = LBound(Str_arr) To UBound(Str_arr)
                NoticeTitle = Replace(NoticeTitle, Str_arr(i), "")
            Next

            Dim UserID As String
            ' The UserID found here becomes the owner on insert and the ownership condition on
            ' update.
            cmd.CommandText = "select UserID from wan_Users where UserName=@UserName"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@UserName", User_Cookie.GetUser().Trim)
            reader = cmd.ExecuteReader()
            reader.Read()
            UserID = reader(0).ToString
            reader.Close()
            ' Cleared so the write statement below carries only its own parameters.
            cmd.Parameters.Clear()

            Dim sqltext, stype As String
            If gonggao.Text = "修改公告" Then
                ' Because of the UserID condition, a notice owned by another user is left
                ' unchanged, yet the redirect still happens.
                sqltext = "update wan_PrNotice set NoticeTitle=@NoticeTitle,NoticeBody=@NoticeBody where NoticeID=@NoticeID and UserID=@UserID"
                cmd.Parameters.AddWithValue("@NoticeTitle", NoticeTitle)
                cmd.Parameters.AddWithValue("@NoticeBody", NoticeBody)
                cmd.Parameters.AddWithValue("@NoticeID", Request.QueryString("id").ToString)
                cmd.Parameters.AddWithValue("@UserID", UserID)
                ' Result page id 9 follows an update and id 8 follows an insert.
                stype = "UserErr.aspx?id=9"
            ElseIf gonggao.Text = "发布公告" Then
                sqltext = "insert wan_PrNotice (NoticeTitle,NoticeBody,UserID) values (@NoticeTitle,@NoticeBody,@UserID)"
                cmd.Parameters.AddWithValue("@NoticeTitle", NoticeTitle)
                cmd.Parameters.AddWithValue("@NoticeBody", NoticeBody)
                cmd.Parameters.AddWithValue("@UserID", UserID)
                stype = "UserErr.aspx?id=8"
            End If
            cmd.CommandText = sqltext
            cmd.ExecuteNonQuery()
            ' The connection is closed before Redirect, because Redirect ends the response.
            If Connection.State = ConnectionState.Open Then Connection.Close()
            Response.Redirect(stype)

        End If

    End Sub
End Class
