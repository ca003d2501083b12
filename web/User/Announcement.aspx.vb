' Lists the signed-in user's notices from wan_PrNotice in a paged grid, with
' first/previous/next/last links, a go-to-page box, and delete and edit commands on each row.
' Page_Load builds the SELECT once and keeps it in Session("CommandText"). Later handlers set
' GridView1.PageIndex first and then call GridViewData with that stored text, which re-queries,
' rebinds and refreshes the pager state. Delete rebinds the same way, while edit redirects to
' AnnouncementAdd.aspx.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web.UI.WebControls

Partial Class User_Announcement
    Inherits System.Web.UI.Page
    Dim User_Cookie As New UserSite
    Dim cmd As New SqlCommand()
    Dim reader As SqlDataReader
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        User_Cookie.OutTime()
        If IsPostBack = False Then
            ' The query text is kept in session so the pager and row handlers can rebind without
            ' rebuilding it. The user name is spliced in as a literal with each single quote
            ' doubled, so ab'c becomes 'ab''c'. Ordering by NoticeID desc puts the highest
            ' NoticeID first.
            Session("CommandText") = "select NoticeID,NoticeBody,NoticeTitle,NoticeTime from wan_PrNotice,wan_Users where wan_PrNotice.UserID=wan_Users.UserID and wan_Users.UserName='" & User_Cookie.GetUser.Trim.Replace("'", "''") & "' order by NoticeID desc"
            GridViewData(Session("CommandText"))
        End If
    End Sub

    ''' <summary>
    ''' Runs the stored query into a fresh DataSet on every call, so the grid shows the table as it
    ''' is at that moment; the adapter opens and closes the connection itself. Callers must set
    ''' PageIndex before calling, because DataBind uses it to pick the rows and PageCount is only
    ''' current after the bind.
    ''' </summary>
    Public Sub GridViewData(ByVal str As String)
        Dim Emlconn As New SqlConnection(ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString)
        Dim adp As New SqlDataAdapter(str, Emlconn)
        Dim dset As New DataSet
        adp.Fill(dset, "table")
        Dim dtable As DataTable = dset.Tables("table")
        Me.GridView1.DataSource = dtable
        Me.GridView1.DataBind()


        ' With 25 rows and a page size of 10, PageCount is 3. PageIndex 0 disables first and
        ' previous, PageIndex 2 disables next and last, and PageIndex 1 enables all four.
        If GridView1.PageCount > 1 Then
            If (GridView1.PageIndex <= 0) Then
                P_fist.Enabled = False
                P_shang.Enabled = False
                P_xia.Enabled = True
                P_wei.Enabled = True
            ElseIf GridView1.PageIndex >= GridView1.PageCount - 1 Then
                P_fist.Enabled = True
                P_shang.Enabled = True
                P_xia.Enabled = False
                P_wei.Enabled = False
            Else
                P_fist.Enabled = True
                P_shang.Enabled = True
                P_xia.Enabled = True
                P_wei.Enabled = True
            End If
        Else
            P_fist.Enabled = False
            P_shang.Enabled = False
            P_xia.Enabled = False
            P_wei.Enabled = False
            TOGO.Enabled = False
        End If

        ' The label and the go-to box show a 1-based page number, while PageIndex is 0-based.
        pagexx.Text = "当前为" & GridView1.PageIndex + 1 & "页　共" & GridView1.PageCount & "页　每页显示" & GridView1.PageSize & "条记录"
        pagexx.Enabled = False
        TOGO_text.Text = GridView1.PageIndex + 1
    End Sub

    Protected Sub TOGO_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TOGO.Click
        Dim i As Integer
        ' Non-numeric input falls back to page 1, and the number is then clamped into
        ' 1..PageCount. Typing 7 with 3 pages lands on page 3, which is PageIndex 2.
        If (Not IsNumeric(TOGO_text.Text.Trim)) Then
            i = 1
        Else
            i = CInt(TOGO_text.Text.Trim)
        End If
        If i < 1 Then
            i = 1
        ElseIf i > GridView1.PageCount Then
            i = GridView1.PageCount
        End If
        GridView1.PageIndex = i - 1
        GridViewData(Session("CommandText").ToString)
    End Sub

    Protected Sub P_fist_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P_fist.Click
        GridView1.PageIndex = 0
        GridViewData(Session("CommandText").ToString)
    End Sub

    Protected Sub P_shang_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P_shang.Click
        ' The guard makes a click while on the first page do nothing, so the index never goes
        ' below 0.
        If GridView1.PageIndex > 0 Then
            GridView1.PageIndex -= 1
            GridViewData(Session("CommandText").ToString)
        End If
    End Sub

    Protected Sub P_xia_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P_xia.Click
        ' Steps forward only when a later page exists.
        If GridView1.PageIndex < GridView1.PageCount - 1 Then
            GridView1.PageIndex += 1
            GridViewData(Session("CommandText").ToString)
        End If
    End Sub

    Protected Sub P_wei_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P_wei.Click
        ' Jumps to the last index, using the PageCount known from the previous bind.
        GridView1.PageIndex = GridView1.PageCount - 1
        GridViewData(Session("CommandText").ToString)
    End Sub

    Protected Sub GridView1_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs) Handles GridView1.RowCommand
        Dim Emlconn As New SqlConnection(ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString)
        If Emlconn.State = ConnectionState.Closed Then
            Emlconn.Open()
        End If
        cmd.Connection = Emlconn
        ' The delete matches a notice only if its UserID belongs to the wan_Users row with the
        ' signed-in name, so another user's NoticeID deletes nothing. Afterwards the grid is
        ' rebound from the stored query and keeps the current PageIndex.
        If e.CommandName = "S_Delete" Then
            cmd.CommandText = "delete wan_PrNotice where NoticeID=@NoticeID and UserID in (select UserID from wan_Users where UserName=@UserName)"
            cmd.Parameters.AddWithValue("@NoticeID", e.CommandArgument.ToString())
            cmd.Parameters.AddWithValue("@UserName", User_Cookie.GetUser.Trim)
            cmd.ExecuteNonQuery()
            If Emlconn.State = ConnectionState.Open Then
                Emlconn.Close()
            End If
            GridViewData(Session("CommandText").ToString)
        ElseIf (e.CommandName = "S_Edit") Then
            ' The connection opened above is closed before Response.Redirect ends the request. The
            ' row's CommandArgument is passed on as the id query value.
            Emlconn.Close()
            Response.Redirect("AnnouncementAdd.aspx?id=" & e.CommandArgument.ToString())
        End If
    End Sub
End Class
