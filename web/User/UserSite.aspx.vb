Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration

Partial Class User_UserSite
    Inherits System.Web.UI.Page
    Dim User_Cookie As New UserSite

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Called before anything else on each load, including the postback that triggers
        ' out_Click.
        User_Cookie.OutTime()
        UserName.Text = User_Cookie.GetUser().Trim()

        Dim connectionString As String = ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString()
        Dim connection As SqlConnection = New SqlConnection(connectionString)

        If connection.State = ConnectionState.Closed Then
            connection.Open()
        End If
        Dim command As New SqlCommand()
        command.Connection = connection


        ' Counts the wan_Business rows tied through PracticeID to any practice row owned by the
        ' user.
        command.CommandText = "select count(*) as t from wan_Practice,wan_Business,wan_Users where wan_Practice.PracticeID=wan_Business.PracticeID and wan_Practice.UserID=wan_Users.UserID and UserName=@UserName"
        command.Parameters.AddWithValue("@UserName", User_Cookie.GetUser().Trim())
        Dim reader As SqlDataReader
        reader = command.ExecuteReader()
        reader.Read()
        baodan.Text = reader(0).ToString
        reader.Close()

        ' Reuses the command, so @UserName from the first query still applies; it counts incoming
        ' (ToWho 0) messages still at State 0, which UserManageShow sets to 1 when one is opened.
        command.CommandText = "select count(*) as t from wan_LeaveWord,wan_Users where wan_LeaveWord.UserID=wan_Users.UserID and ToWho=0 and wan_LeaveWord.State=0 and UserName=@UserName"

        reader = command.ExecuteReader()
        reader.Read()
        liuyan.Text = reader(0).ToString
        reader.Close()

        ' Columns are read by position from the first company row: 2 is the phone, 1 the email, 0
        ' the QQ number; an empty table makes the first index throw.
        command.CommandText = "select CompanyQQ,CompanyEmail,CompanyPhone from wan_Company"
        reader = command.ExecuteReader()
        reader.Read()
        dianhua.Text = reader(2).ToString
        email.Text = reader(1).ToString
        qq.Text = reader(0).ToString
        reader.Close()

        connection.Close()

    End Sub

    Protected Sub out_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles out.Click
        ' Logout is left entirely to UserSite.OutLogin.
        User_Cookie.OutLogin()
    End Sub

    ''' <summary>
    ''' Writes the PracticeID of the user's first matching practice row straight into the response,
    ''' or nothing if the user has none.
    ''' </summary>
    Public Sub PID()
        Dim connectionString As String = ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString()
        Dim connection As SqlConnection = New SqlConnection(connectionString)

        If connection.State = ConnectionState.Closed Then
            connection.Open()
        End If
        Dim command As New SqlCommand()
        command.Connection = connection

        command.CommandText = "select PracticeID from wan_Users,wan_Practice where wan_Users.UserID=wan_Practice.UserID and UserName=@UserName"
        command.Parameters.AddWithValue("@UserName", User_Cookie.GetUser().Trim())
        Dim reader As SqlDataReader
        reader = command.ExecuteReader()
        If reader.Read Then
            Response.Write(reader(0).ToString)
            reader.Close()
        End If
        connection.Close()
    End Sub
End Class
