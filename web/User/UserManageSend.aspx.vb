Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System
Imports System.Configuration
Imports System.Data
Imports System.Data.SqlClient

Partial Class User_UserManageSend
    Inherits System.Web.UI.Page
    Dim User_Cookie As New UserSite
    Dim cmd As New SqlCommand
    Dim reader As SqlDataReader

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        User_Cookie.OutTime()
    End Sub

    Protected Sub gonggao_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles gonggao.Click

        Dim Strs, LeaveTitle, LeaveBody, UserID As String

        Dim connectionString As String = ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString()
        Dim connection As SqlConnection = New SqlConnection(connectionString)

        If connection.State = ConnectionState.Closed Then
            connection.Open()
        End If
        cmd.Connection = connection

        LeaveTitle = Title.Text.Trim()
        LeaveBody = xinxi.Text.Trim()

        ' Each of <, > and ' is removed from title and body; for example a title of <b>Tom's</b>
        ' becomes bToms/b.
        Dim str As String = "<,>,'"
        Dim i As Integer
        Dim Marks As Object = Split(str, ",")

        For i = LBound(Marks) To UBound(Marks)
            LeaveTitle = Replace(LeaveTitle, Marks(i), "")
            LeaveBody = Replace(LeaveBody, Marks(i), "")
        Next

        cmd.CommandText = "select UserID from wan_Users where UserName=@UserName"
        cmd.Parameters.AddWithValue("@UserName", User_Cookie.GetUser().Trim())
        reader = cmd.ExecuteReader()
        ' The first row's UserID is taken; with no matching user row, reading column 0 throws.
        reader.Read()
        UserID = reader(0).ToString

        reader.Close()
        ' ToWho is fixed at 1, which UserManageShow reads as a message sent by the user, and
        ' LeaveTime is the current time as text in the server's culture format.
        Strs = "insert wan_LeaveWord (LeaveTitle,LeaveBody,ToWho,LeaveTime,UserID) values (@LeaveTitle,@LeaveBody,'1',@LeaveTime,@UserID)"
        cmd.Parameters.AddWithValue("@LeaveTitle", LeaveTitle)
        cmd.Parameters.AddWithValue("@LeaveBody", LeaveBody)
        cmd.Parameters.AddWithValue("@LeaveTime", CStr(Now))
        cmd.Parameters.AddWithValue("@UserID", UserID)


        cmd.CommandText = Strs
        
        cmd.ExecuteNonQuery()

        If connection.State = ConnectionState.Open Then
            connection.Close()
        End If

        ' Id 7 makes UserErr show the send-success message with a link back to this page.
        Response.Redirect("UserErr.aspx?id=7")

    End Sub
End Class
