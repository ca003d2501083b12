' Shows the signed-in user's messages from wan_LeaveWord in a paged grid, sorted by State and then
' by newest LeaveID. Page_Load and send_Click list the ToWho=1 rows and shou_Click lists the
' ToWho=0 rows. Each of them first looks up the user's UserID by name, stores the resulting SELECT
' in Session("CommandText") and binds it through GridViewData. The pager, go-to and delete
' handlers all rebind from that stored text, so the last chosen list stays in view. RowDataBound
' runs for each data row during a bind, querying the sender name and setting the read and reply
' indicators.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Drawing.Color
Imports System.Web.UI.WebControls

Partial Class User_UserManage
    Inherits System.Web.UI.Page
    Dim User_Cookie As New UserSite
    ''' <summary>
    ''' Holds the sender lookup query chosen in RowDataBound. GridViewData's parameter of the same
    ''' name shadows it.
    ''' </summary>
    Dim str As String
    Dim i As Integer
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        User_Cookie.OutTime()
        ' If no wan_Users row matches the name, the method returns before storing a query or
        ' binding. The grid then stays empty, and Session("CommandText") keeps whatever it already
        ' held under that key.
        If IsPostBack = False Then
            Dim ConnCommand As String
            ConnCommand = "select UserID from wan_Users where UserName=@UserName"
            Dim Emlconn As New SqlConnection(ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString)
            If Emlconn.State = ConnectionState.Closed Then
                Emlconn.Open()
            End If
            Dim cmd As New SqlCommand(ConnCommand, Emlconn)
            cmd.Parameters.AddWithValue("@UserName", User_Cookie.GetUser.Trim)
            Dim reader As SqlDataReader = cmd.ExecuteReader()
            If reader.Read() = True Then
                ' UserID comes from the lookup above and is spliced in as a quoted literal with
                ' single quotes doubled. Sorting by State ascending puts State 0 rows, shown below
                ' as unread, ahead of the others.
                Session("CommandText") = "select * from wan_LeaveWord where ToWho=1 and UserID='" & reader(0).ToString.Trim.Replace("'", "''") & "' order by State,LeaveID desc"
            Else
                Emlconn.Close()
                Return
            End If
            reader.Close()
            If Emlconn.State = ConnectionState.Open Then
                Emlconn.Close()
            End If
            GridViewData(Session("CommandText"))
        End If
    End Sub

    ''' <summary>
    ''' Fills a new DataSet from the given SELECT and binds it. PageIndex must be set beforehand,
    ''' because the bind uses it and PageCount is only current afterwards. For example, 11 rows at a
    ''' page size of 10 give PageCount 2, so on the first page only next and last are enabled.
    ''' </summary>
    Public Sub GridViewData(ByVal str As String)
        Dim Emlconn As New SqlConnection(ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString)
        Dim adp As New SqlDataAdapter(str, Emlconn)
        Dim dset As New DataSet
        adp.Fill(dset, "table")
        Dim dtable As DataTable = dset.Tables("table")
        Me.GridView1.DataSource = dtable
        Me.GridView1.DataBind()


        If GridView1.PageCount > 1 Then
            TOGO.Enabled = True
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
            ' With one page or none, all four pager links and TOGO are disabled; more pages enable TOGO again.
            P_fist.Enabled = False
            P_shang.Enabled = False
            P_xia.Enabled = False
            P_wei.Enabled = False
            TOGO.Enabled = False
        End If

        ' The page numbers shown are 1-based, while PageIndex is 0-based.
        pagexx.Text = "当前为" & GridView1.PageIndex + 1 & "页　共" & GridView1.PageCount & "页　每页显示" & GridView1.PageSize & "条记录"
        pagexx.Enabled = False
        TOGO_text.Text = GridView1.PageIndex + 1
    End Sub
    Protected Sub GridView1_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs) Handles GridView1.RowCommand
        ' Removes a message only when its UserID belongs to the signed-in user name, so a LeaveID
        ' from another user's list deletes nothing. The connection is opened just before the
        ' single ExecuteNonQuery and closed just after it. The grid is then rebound from the
        ' stored query with the current PageIndex.
        If e.CommandName = "S_Delete" Then
            Dim No As String
            No = e.CommandArgument.ToString()
            Dim Emlconn As New SqlConnection(ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString)
            Dim sqlstr As String
            sqlstr = "delete wan_LeaveWord where LeaveID=@LeaveID and UserID in (select UserID from wan_Users where UserName=@UserName)"
            Dim command As SqlCommand = New SqlCommand()
            command.Connection = Emlconn
            command.CommandText = sqlstr
            command.Parameters.AddWithValue("@LeaveID", No)
            command.Parameters.AddWithValue("@UserName", User_Cookie.GetUser.Trim)
            If Emlconn.State = ConnectionState.Closed Then
                Emlconn.Open()
            End If
            command.ExecuteNonQuery()
            If Emlconn.State = ConnectionState.Open Then
                Emlconn.Close()
            End If
            GridViewData(Session("CommandText"))
        End If

    End Sub

    ''' <summary>
    ''' Runs for each row that DataBind creates, and the DataRow check skips header, footer and
    ''' pager rows. Each data row opens its own connection for a one-value lookup, so the number of
    ''' lookups grows with the rows on the page.
    ''' </summary>
    Protected Sub GridView1_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles GridView1.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            Dim drv As DataRowView = CType(e.Row.DataItem, DataRowView)
            Dim state As Image
            state = CType(e.Row.FindControl("Reader"), Image)
            Dim HF As Label
            HF = CType(e.Row.FindControl("ReManager"), Label)
            Dim Emlconn As New SqlConnection(ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString)
            Dim cmd As New SqlCommand()

            Dim FaRen As Literal
            FaRen = CType(e.Row.FindControl("fajianren"), Literal)
            cmd.Connection = Emlconn
            If Emlconn.State = ConnectionState.Closed Then
                Emlconn.Open()
            End If
            ' ToWho picks the sender name: 1 is the studio itself (wan_Users), 0 is the site
            ' (wan_Company); UserID is the studio's in both.
            If CInt(drv("ToWho")) = 1 Then
                str = "select UserName from wan_Users where UserID=@UserID"
            ElseIf CInt(drv("ToWho")) = 0 Then
                str = "select CompanyName from wan_Company"
            End If
            cmd.CommandText = str
            ' @UserID is added for both queries even though the wan_Company query does not
            ' reference it. Only the first row the reader returns is shown.
            cmd.Parameters.AddWithValue("@UserID", drv("UserID").ToString)
            Dim reader As SqlDataReader = cmd.ExecuteReader()
            ' When the lookup finds no row, FaRen.Text is left unset.
            If reader.Read = True Then
                FaRen.Text = reader(0).ToString
            End If
            reader.Close()
            Emlconn.Close()
            ' State 0 shows the plain folder icon with the unread tooltip, and any other value
            ' shows the highlighted icon with the read tooltip.
            If CInt(drv("State")) = 0 Then
                state.ImageUrl = "img/folder.gif"
                state.ToolTip = "未阅读信息"
            Else
                state.ImageUrl = "img/hotfolder.gif"
                state.ToolTip = "已阅读信息"
            End If
            ' IsReply 0 shows a blue NO and anything else a red YES. Blue and Red come from the
            ' System.Drawing.Color import.
            If drv("IsReply") = 0 Then
                HF.Text = "NO"
                HF.ForeColor = Blue
            Else
                HF.Text = "YES"
                HF.ForeColor = Red
            End If
        End If
    End Sub

    Protected Sub TOGO_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TOGO.Click
        Dim i As Integer
        ' A blank or non-numeric entry goes to page 1. After that, -2 becomes 1 and 9 with 4 pages
        ' becomes 4, so PageIndex ends up between 0 and PageCount-1.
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
        ' Steps back only when not on the first page, so the index never goes below 0.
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
        ' Uses the PageCount known from the previous bind.
        GridView1.PageIndex = GridView1.PageCount - 1
        GridViewData(Session("CommandText").ToString)
    End Sub

    ''' <summary>
    ''' Rebuilds the ToWho=1 list the same way Page_Load does, so the view can switch back after the
    ''' ToWho=0 list was shown. PageIndex is left unchanged.
    ''' </summary>
    Protected Sub send_Click(ByVal sender As Object, ByVal e As EventArgs) Handles send.Click
        Dim ConnCommand As String
        ConnCommand = "select UserID from wan_Users where UserName=@UserName"
        Dim Emlconn As New SqlConnection(ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString)
        If Emlconn.State = ConnectionState.Closed Then
            Emlconn.Open()
        End If
        Dim cmd As New SqlCommand(ConnCommand, Emlconn)
        cmd.Parameters.AddWithValue("@UserName", User_Cookie.GetUser.Trim)
        Dim reader As SqlDataReader = cmd.ExecuteReader()
        If reader.Read() = True Then
            Session("CommandText") = "select * from wan_LeaveWord where ToWho=1 and UserID='" & reader(0).ToString.Trim.Replace("'", "''") & "' order by State,LeaveID desc"
        Else
            Emlconn.Close()
            Return
        End If
        reader.Close()
        If Emlconn.State = ConnectionState.Open Then
            Emlconn.Close()
        End If
        GridViewData(Session("CommandText"))
    End Sub

    ''' <summary>
    ''' Switches the list to ToWho=0 rows. Their sender is the site.
    ''' </summary>
    Protected Sub shou_Click(ByVal sender As Object, ByVal e As EventArgs) Handles shou.Click
        ' Follows send_Click step for step, differing only in ToWho=0 in the stored query. A
        ' failed name lookup likewise returns without rebinding.
        Dim ConnCommand As String
        ConnCommand = "select UserID from wan_Users where UserName=@UserName"
        Dim Emlconn As New SqlConnection(ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString)
        If Emlconn.State = ConnectionState.Closed Then
            Emlconn.Open()
        End If
        Dim cmd As New SqlCommand(ConnCommand, Emlconn)
        cmd.Parameters.AddWithValue("@UserName", User_Cookie.GetUser.Trim)
        Dim reader As SqlDataReader = cmd.ExecuteReader()
        If reader.Read() = True Then
            Session("CommandText") = "select * from wan_LeaveWord where ToWho=0 and UserID='" & reader(0).ToString.Trim.Replace("'", "''") & "' order by State,LeaveID desc"
        Else
            Emlconn.Close()
            Return
        End If
        reader.Close()
        If Emlconn.State = ConnectionState.Open Then
            Emlconn.Close()
        End If
        GridViewData(Session("CommandText"))
    End Sub

End Class
