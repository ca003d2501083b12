' Lists payment records whose PayToName is one of the logged-in user's practice names. The user
' can filter by order number or by day, delete rows, page through results, and change the bank and
' card stored for them. Every list query goes through GridViewData with the parameters @user and
' @value. The current SQL text, user and filter value are kept in Session("CommandText"),
' Session("CommandUser") and Session("CommandValue"), so paging, jumping and deleting rebind with
' the last filter. Each filter handler sets all three session keys before it calls GridViewData.
Imports System.Configuration
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Partial Public Class User_UserBills
    Inherits System.Web.UI.Page
    Dim User_Cookie As New UserSite
    ''' <summary>
    ''' Loop index used when searching the bank drop-down for the user's stored BankID.
    ''' </summary>
    Private i As Integer
    ''' <summary>
    ''' One command object is shared by this page instance; Page_Load and GridView1_RowCommand each
    ''' set its connection, text and parameters before use.
    ''' </summary>
    Dim cmd As New SqlCommand
    Dim reader As SqlDataReader
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        User_Cookie.OutTime()

        If Not IsPostBack Then

            ' The unfiltered query has no @value; Session("CommandValue") is set to an empty
            ' string only so GridViewData has a value to pass.
            Session("CommandText") = "select PayID,BankName,BusinessID,PayName,Money,PayTime from wan_Pay,wan_Bank where wan_Pay.BankID=wan_Bank.BankID and wan_Pay.PayToName in (select PracticeName from wan_Practice,wan_Users where wan_Practice.UserID=wan_Users.UserID and UserName=@user) order by PayID desc"
            Session("CommandUser") = User_Cookie.GetUser
            Session("CommandValue") = ""
            GridViewData(Session("CommandText").ToString)

            Dim DataConn As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString)

            cmd.CommandText = "select BankID,BankName from wan_Bank"
            cmd.Connection = DataConn
            If DataConn.State = ConnectionState.Closed Then DataConn.Open()
            reader = cmd.ExecuteReader
            While reader.Read
                ' Each item shows BankName and holds BankID as its value, in the order the query
                ' returns them.
                DropDownList1.Items.Add(New ListItem(reader(1), reader(0)))
            End While
            reader.Close()

            cmd.CommandText = "select BankID,PracticeBCardID,PracticeRealName from wan_Practice,wan_Users where wan_Practice.UserID=wan_Users.UserID and UserName=@user"
            cmd.Parameters.AddWithValue("@user", User_Cookie.GetUser().Trim)

            reader = cmd.ExecuteReader

            ' Only the first row returned for the user is read; its bank, card number and real
            ' name fill the edit fields.
            reader.Read()
            For i = 0 To DropDownList1.Items.Count - 1
                ' Values are compared as integers; if no item matches, the drop-down keeps its
                ' default selection.
                If CInt(DropDownList1.Items(i).Value) = CInt(reader("BankID").ToString) Then

                    DropDownList1.SelectedIndex = i
                    Exit For

                End If
            Next

            CardID.Text = reader("PracticeBCardID").ToString.Trim
            CardName.Text = reader("PracticeRealName").ToString.Trim
            reader.Close()

            If DataConn.State = ConnectionState.Open Then DataConn.Close()
        End If

    End Sub

    Protected Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        Dim ddno2 As String = ddno.Text.Trim
        ' Non-numeric order numbers stop here with an alert, and the grid keeps its previous
        ' contents.
        If Not IsNumeric(ddno2) Then
            Response.Write("<script language='javascript'>alert('订单号必须是数字！')</script>")
            Exit Sub
        End If

        ' Splitting on commas gives the three characters <, > and ', and each is removed from the
        ' input in turn.
        Dim c As String = "<,>,'"
        Dim b() As String
        Dim a As Integer
        b = Split(c, ",")
        For a = LBound(b) To UBound(b)
            ddno2 = Replace(ddno2, b(a), "")
        Next
        ' Same list as the initial query, narrowed to the single BusinessID passed in @value.
        Session("CommandText") = "select PayID,BankName,BusinessID,PayName,Money,PayTime from wan_Pay,wan_Bank where wan_Pay.BankID=wan_Bank.BankID and wan_Pay.PayToName in (select PracticeName from wan_Practice,wan_Users where wan_Practice.UserID=wan_Users.UserID and UserName=@user) and wan_Pay.BusinessID=@value order by PayID desc"
        Session("CommandUser") = User_Cookie.GetUser
        Session("CommandValue") = ddno2

        GridViewData(Session("CommandText").ToString)
    End Sub

    Protected Sub GridView1_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs) Handles GridView1.RowCommand
        If e.CommandName = "DataDelete" Then
            Dim DataConn As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString)
            ' Requiring PayToName to belong to the user's practices means a PayID from another
            ' user's payments deletes nothing.
            Dim comStr As String = "delete wan_Pay where PayID=@id and PayToName in (select PracticeName from wan_Practice,wan_Users where wan_Practice.UserID=wan_Users.UserID and UserName=@user)"

            cmd.Connection = DataConn
            cmd.CommandText = comStr
            cmd.Parameters.AddWithValue("@id", e.CommandArgument.ToString)
            cmd.Parameters.AddWithValue("@user", User_Cookie.GetUser)
            If DataConn.State = ConnectionState.Closed Then DataConn.Open()
            cmd.ExecuteNonQuery()
            If DataConn.State = ConnectionState.Open Then DataConn.Close()
            ' Rebinds with the stored query, so the current filter stays in place after a delete.
            GridViewData(Session("CommandText").ToString)
        End If
    End Sub

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Dim hid As HiddenField
        ' The chosen date is read from a hidden field inside the Datex1 control.
        hid = DirectCast(Datex1.FindControl("hidd"), HiddenField)
        Dim zhizhi As String = hid.Value.Trim

        Dim c As String = "<,>,'"
        Dim b() As String
        Dim a As Integer
        b = Split(c, ",")
        For a = LBound(b) To UBound(b)
            zhizhi = Replace(zhizhi, b(a), "")
        Next

        ' datediff(day, PayTime, @value) counts day boundaries, so requiring it to be at least 0
        ' and below 1 keeps only payments made on the chosen calendar day: a payment late on that
        ' day gives 0 and is kept, while one from the day before gives 1 and is dropped.
        Session("CommandText") = "select PayID,BankName,BusinessID,PayName,Money,PayTime from wan_Pay,wan_Bank where wan_Pay.BankID=wan_Bank.BankID and wan_Pay.PayToName in (select PracticeName from wan_Practice,wan_Users where wan_Practice.UserID=wan_Users.UserID and UserName=@user) and datediff(day,wan_Pay.PayTime,@value)>=0 and datediff(day,wan_Pay.PayTime,@value)<1 order by PayID desc"
        Session("CommandUser") = User_Cookie.GetUser
        Session("CommandValue") = zhizhi

        GridViewData(Session("CommandText").ToString)
    End Sub

    Protected Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click

        Dim cardid2 As String
        Dim bankid2 As String
        Dim c As String = "<,>,'"
        Dim b() As String
        Dim a As Integer
        b = Split(c, ",")
        cardid2 = CardID.Text.Trim
        ' The drop-down value is the BankID, so this is the ID of the chosen bank.
        bankid2 = DropDownList1.SelectedValue
        For a = LBound(b) To UBound(b)

            cardid2 = Replace(cardid2, b(a), "")
            bankid2 = Replace(bankid2, b(a), "")

        Next

        Dim DataConn As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString)
        If DataConn.State = ConnectionState.Closed Then DataConn.Open()

        Dim mand As New SqlCommand
        mand.Connection = DataConn
        mand.CommandText = "update wan_Practice set BankID=@bank,PracticeBCardID=@card where UserID=(select UserID from wan_Users where UserName=@user)"
        ' The stored BankID is the chosen item's value, the bank's own BankID.
        mand.Parameters.AddWithValue("@bank", bankid2)
        mand.Parameters.AddWithValue("@card", cardid2)
        mand.Parameters.AddWithValue("@user", User_Cookie.GetUser.Trim)

        mand.ExecuteNonQuery()
        If DataConn.State = ConnectionState.Open Then DataConn.Close()
        ' After the update the user is sent to UserErr.aspx with id=4 instead of seeing the page
        ' again.
        Response.Redirect("UserErr.aspx?id=4")
    End Sub

    Protected Sub P_fist_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P_fist.Click
        GridView1.PageIndex = 0
        GridViewData(Session("CommandText").ToString)
    End Sub

    Protected Sub P_shang_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P_shang.Click
        ' Both the previous and next handlers change the page only inside 0 to PageCount-1, so the
        ' grid never asks for a page that does not exist.
        If GridView1.PageIndex > 0 Then
            GridView1.PageIndex -= 1
            GridViewData(Session("CommandText").ToString)
        End If
    End Sub

    Protected Sub P_xia_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P_xia.Click
        If GridView1.PageIndex < GridView1.PageCount - 1 Then
            GridView1.PageIndex += 1
            GridViewData(Session("CommandText").ToString)
        End If
    End Sub

    Protected Sub P_wei_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P_wei.Click
        GridView1.PageIndex = GridView1.PageCount - 1
        GridViewData(Session("CommandText").ToString)
    End Sub

    Public Sub GridViewData(ByVal str As String)
        Dim DataConn As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString)
        Dim DataAdp As New SqlDataAdapter(str, DataConn)
        DataAdp.SelectCommand.Parameters.AddWithValue("@user", Convert.ToString(Session("CommandUser")))
        ' Both parameters are added for every query text, including the texts that do not use
        ' @value.
        DataAdp.SelectCommand.Parameters.AddWithValue("@value", Convert.ToString(Session("CommandValue")))
        Dim DataSet As New DataSet

        DataAdp.Fill(DataSet, "table")
        GridView1.DataSource = DataSet.Tables("table")

        GridView1.DataBind()

        ' On the first page First and Previous are disabled; on the last page Next and Last are
        ' disabled; with one page or none, all four buttons and TOGO are disabled.
        If GridView1.PageCount > 1 Then
            If GridView1.PageIndex <= 0 Then
                P_fist.Enabled = False
                P_shang.Enabled = False
                P_xia.Enabled = True
                P_wei.Enabled = True
            ElseIf (GridView1.PageIndex >= GridView1.PageCount - 1) Then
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

        pagexx.Text = "当前为" & GridView1.PageIndex + 1 & "页　共" & GridView1.PageCount & "页　每页显示" & GridView1.PageSize & "条记录"

        pagexx.Enabled = False

        ' The box shows the 1-based page number, which TOGO_Click reads back.
        TOGO_text.Text = GridView1.PageIndex + 1
    End Sub

    Protected Sub list_all_Click(ByVal sender As Object, ByVal e As EventArgs) Handles list_all.Click
        ' Redirecting loads the page as a first request, so Page_Load resets the session to the
        ' unfiltered query.
        Response.Redirect("UserBills.aspx")
    End Sub

    Protected Sub TOGO_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TOGO.Click
        Dim intNum As Integer
        ' Non-numeric input goes to page 1, and numbers are clamped to the range 1 to PageCount:
        ' with PageCount 3, an entry of 7 becomes 3, which is PageIndex 2.
        If IsNumeric(TOGO_text.Text.Trim) = False Then
            intNum = 1
        Else
            intNum = CType(TOGO_text.Text.Trim, Integer)
        End If

        If intNum < 1 Then
            intNum = 1
        Else
            If intNum > GridView1.PageCount Then
                intNum = GridView1.PageCount
            End If
        End If
        GridView1.PageIndex = intNum - 1
        GridViewData(Session("CommandText").ToString)
    End Sub
End Class
