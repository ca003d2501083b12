' Shows help entries from wan_Help where ToWho is 1, newest first, in a paged grid with first,
' previous, next and last buttons and a jump-to-page box. The grid is bound only on the first
' request. On a postback, each navigation handler sets GridView1.PageIndex and then calls
' GridViewData. GridViewData requeries the whole table, rebinds, sets the buttons for the new
' position and refreshes the page-status text. RowDataBound copies each row's two columns into the
' template labels.
Imports System
Imports System.Linq
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebParts
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web.Configuration

Partial Class User_UserQuestion
    Inherits System.Web.UI.Page
    Dim User_Cookie As New UserSite

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs on every request, postbacks included, before any binding.
        User_Cookie.OutTime()
        If Not IsPostBack Then
            GridViewData()
        End If
    End Sub

    Protected Sub GridView1_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles GridView1.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            Dim title As Label
            Dim xbody As Label
            ' Both labels must exist in the item template, or the Text assignments below fail.
            title = e.Row.FindControl("title")
            xbody = e.Row.FindControl("xbody")
            Dim drv As DataRowView = e.Row.DataItem
            title.Text = drv("HelpTitle").ToString()
            xbody.Text = drv("HelpBody").ToString()
        End If
    End Sub

    Sub GridViewData()
        Dim conn As New SqlConnection(ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString())
        Dim da As New SqlDataAdapter("select HelpBody,HelpTitle from wan_Help where ToWho=1 order by HelpID desc", conn)

        Dim ds As New DataSet
        da.Fill(ds, "table")
        Dim dt As DataTable = ds.Tables("table")
        GridView1.DataSource = dt
        GridView1.DataBind()
        ' With 3 pages, index 0 disables first and previous, index 2 disables next and last, and
        ' index 1 enables all four.
        If GridView1.PageCount > 1 Then
            If Me.GridView1.PageIndex <= 0 Then
                P_fist.Enabled = False
                P_shang.Enabled = False
                P_xia.Enabled = True
                P_wei.Enabled = True
            ElseIf Me.GridView1.PageIndex >= GridView1.PageCount - 1 Then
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
            ' With one page or none, all four buttons and the jump button are disabled.
            P_fist.Enabled = False
            P_shang.Enabled = False
            P_xia.Enabled = False
            P_wei.Enabled = False
            TOGO.Enabled = False
        End If
        ' With index 1, 3 pages and page size 10, this reads page 2 of 3, 10 records per page.
        pagexx.Text = "当前为" & Me.GridView1.PageIndex + 1 & "页　共" & Me.GridView1.PageCount & "页　每页显示" & Me.GridView1.PageSize & "条记录"
        pagexx.Enabled = False
        ' Puts the current page back into the jump box so it matches the grid.
        TOGO_text.Text = Me.GridView1.PageIndex + 1
    End Sub

    Protected Sub P_fist_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P_fist.Click
        Me.GridView1.PageIndex = 0
        GridViewData()
    End Sub

    Protected Sub P_shang_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P_shang.Click
        If Me.GridView1.PageIndex > 0 Then
            Me.GridView1.PageIndex -= 1
            GridViewData()
        End If
    End Sub

    Protected Sub P_xia_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P_xia.Click
        ' PageCount here is from the previous bind, since the grid is not rebound until after the
        ' index changes.
        If Me.GridView1.PageIndex < Me.GridView1.PageCount - 1 Then
            Me.GridView1.PageIndex += 1
            GridViewData()
        End If
    End Sub

    Protected Sub P_wei_Click(ByVal sender As Object, ByVal e As EventArgs) Handles P_wei.Click
        Me.GridView1.PageIndex = Me.GridView1.PageCount - 1
        GridViewData()
    End Sub

    Protected Sub TOGO_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TOGO.Click

        Dim topage As Integer
        ' Non-numeric input goes to page 1. Numbers are clamped to the range 1 to PageCount, so
        ' with 3 pages an entry of 7 becomes page 3, which is index 2.
        If Not IsNumeric(TOGO_text.Text.Trim) Then
            topage = 1
        Else
            topage = CInt(TOGO_text.Text.Trim)
        End If
        If topage < 1 Then
            topage = 1
        ElseIf topage > Me.GridView1.PageCount Then
            topage = Me.GridView1.PageCount
        End If
        Me.GridView1.PageIndex = topage - 1
        GridViewData()

    End Sub
End Class
