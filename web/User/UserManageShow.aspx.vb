Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration

Partial Class User_UserManageShow
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Set from the query string on every request, postbacks included, so reixinxi_Click works on
    ''' the same message id the page was opened with.
    ''' </summary>
    Dim LeaveID As String = ""
    Dim User_Cookie As New UserSite
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        User_Cookie.OutTime()

        Dim str As String = ""

        LeaveID = Request.QueryString("id")

        If Not (IsPostBack) Then
            ' A missing or non-numeric id leaves every control at its markup default.
            If LeaveID <> "" And IsNumeric(LeaveID) Then

                Dim connectionString As String = ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString()
                Dim connection As SqlConnection = New SqlConnection(connectionString)

                If connection.State = ConnectionState.Closed Then
                    connection.Open()
                End If
                Dim command As New SqlCommand()
                command.Connection = connection

                ' Only the signed-in studio's own messages are shown.
                command.CommandText = "select * from wan_LeaveWord where LeaveID=@LeaveID and UserID in (select UserID from wan_Users where UserName=@UserName)"
                command.Parameters.AddWithValue("@LeaveID", LeaveID)
                command.Parameters.AddWithValue("@UserName", User_Cookie.GetUser().Trim())
                Dim reader As SqlDataReader
                reader = command.ExecuteReader()
                Dim repstring As String
                ' No row means the id does not exist or belongs to another user, and the page
                ' stays empty.
                If Not reader.Read() Then
                    connection.Close()
                    Return
                End If

                ' ToWho 1 marks a message the user sent (UserManageSend inserts it that way), so
                ' the sender shown is the user; otherwise the first company name is shown as the
                ' sender.
                If CInt(reader("ToWho").ToString) = 1 Then
                    NickName.Text = User_Cookie.GetUser()
                Else
                    str = "select CompanyName from wan_Company"

                    Dim connectionString1 As String = ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString()
                    Dim selectSQL1 As String = str
                    Dim connection1 As SqlConnection = New SqlConnection(connectionString1)
                    Dim adapter1 As New SqlDataAdapter(selectSQL1, connection1)
                    adapter1.SelectCommand.Parameters.AddWithValue("@UserID", reader("UserID").ToString)
                    Dim ds1 As DataSet = New DataSet()

                    ' Fill opens and closes connection1 itself, so this query can run while the
                    ' main connection is still busy with the open reader.
                    adapter1.Fill(ds1, "table")
                    NickName.Text = ds1.Tables("table").Rows(0).Item(0).ToString
                    connection1.Close()
                    ' The read mark is only stored here and run after reader.Close, since the main
                    ' connection cannot run a second command while its reader is open.
                    str = "update wan_LeaveWord set State=1 where LeaveID=@LeaveID"
                End If


                LeaveTitle.Text = reader("LeaveTitle").ToString.Trim
                ' Line breaks become <BR/> and every space becomes two &nbsp; entities; for
                ' example "a b" followed by CRLF and "c" becomes a&nbsp;&nbsp;b<BR/>c.
                repstring = Replace(reader("LeaveBody").ToString, Chr(13) + Chr(10), "<BR/>")
                LeaveBody.Text = Replace(repstring, " ", "&nbsp;&nbsp;")
                ReplyContent.Text = reader("ReplyContent").ToString

                ' Only an incoming message with IsReply 0 keeps the reply box editable and the
                ' reply button enabled; sent messages and already replied ones are locked.
                If CInt(reader("ToWho").ToString()) = 1 Then
                    ReplyContent.ReadOnly = True
                    ReplyContent.ToolTip = "您不可以对回复内容进行修改"
                    reixinxi.Enabled = False
                Else
                    If CInt(reader("IsReply").ToString) <> 0 Then
                        ReplyContent.ReadOnly = True
                        ReplyContent.ToolTip = "您不可以对回复内容进行修改"
                        reixinxi.Enabled = False
                    End If
                End If
                ' Shows today's date only; the stored reply time is taken from Now when the reply
                ' is saved.
                ReplyTime.Text = Date.Today
                ReplyTime.Focus()

                reader.Close()

                ' str is non-empty only for incoming messages, so only those are marked read;
                ' @LeaveID is still attached from the select.
                If str <> "" Then
                    command.CommandText = str
                    command.ExecuteNonQuery()
                End If

                If connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
            End If
        End If
    End Sub

    Protected Sub reixinxi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles reixinxi.Click

        Dim str As String = ReplyContent.Text

        Dim InputString As String = "<,>,'"
        Dim i As Integer
        Dim Inputs As Object = Split(InputString, ",")

        ' Strips <, > and ' from the reply in the same way UserManageSend does for its title and
        ' body.
        For i = LBound(Inputs) To UBound(Inputs)
            str = Replace(str, Inputs(i), "")
        Next

        Dim connectionString As String = ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString()
        Dim connection As SqlConnection = New SqlConnection(connectionString)

        If connection.State = ConnectionState.Closed Then
            connection.Open()
        End If
        Dim command As New SqlCommand()
        command.Connection = connection

        ' Both updates touch only the signed-in studio's own message.
        command.CommandText = "update wan_LeaveWord set IsReply=1 where LeaveID=@LeaveID and UserID in (select UserID from wan_Users where UserName=@UserName)"
        command.Parameters.AddWithValue("@LeaveID", LeaveID)
        command.Parameters.AddWithValue("@UserName", User_Cookie.GetUser().Trim())
        ' Setting IsReply to 1 is what makes Page_Load lock the reply box next time; both
        ' parameters stay on the command and are reused by the second update.
        command.ExecuteNonQuery()

        command.CommandText = "update wan_LeaveWord set ReplyContent=@ReplyContent,ReplyTime=@ReplyTime where LeaveID=@LeaveID and UserID in (select UserID from wan_Users where UserName=@UserName)"
        command.Parameters.AddWithValue("@ReplyContent", str)
        ' Stored as the current time in text, in the server's culture format.
        command.Parameters.AddWithValue("@ReplyTime", CStr(Now))
        command.ExecuteNonQuery()

        If connection.State = ConnectionState.Open Then
            connection.Close()
        End If

        Response.Redirect("UserErr.aspx?id=6")
    End Sub
End Class
