' Shows each game's GameNum as a percentage of the total across all rows of wan_Game. Page_Load
' runs the same query twice: the first pass adds up GameNum into Session("sum"), and the second
' pass binds the rows to Repeater1. Repeater1_ItemDataBound then divides each row's GameNum by
' that session total. The total must be stored before DataBind, because every row reads it during
' binding.
Imports System.Data
Imports System.Configuration
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Partial Public Class User_GameDataSum
    Inherits System.Web.UI.Page
    Dim User_Cookie As New UserSite
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        User_Cookie.OutTime()
        Dim DataConn As New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("SQLCONNECTIONSTRING").ToString)
        Dim DataCmd As New SqlCommand
        DataCmd.Connection = DataConn
        DataCmd.CommandText = "select GameName,GameNum from wan_Game order by GameID desc"
        If DataConn.State = ConnectionState.Closed Then DataConn.Open()
        Dim DataRead As SqlDataReader = DataCmd.ExecuteReader()
        Session("sum") = 0
        While DataRead.Read
            Session("sum") = CInt(Session("sum")) + CInt(DataRead.Item("GameNum"))
        End While
        ' A total of zero is replaced by 1, so the division during binding cannot divide by zero;
        ' every game then shows 0%.
        If CInt(Session("sum")) = 0 Then
            Session("sum") = 1
        End If
        DataRead.Close()

        ' A SqlDataReader moves forward only, so the query runs again to get a fresh set of rows
        ' for binding.
        DataRead = DataCmd.ExecuteReader()
        If DataRead.HasRows Then
            Repeater1.DataSource = DataRead
            Repeater1.DataBind()
        End If
        DataRead.Close()
        DataConn.Close()
    End Sub

    Protected Sub Repeater1_ItemDataBound(ByVal sender As Object, ByVal e As RepeaterItemEventArgs) Handles Repeater1.ItemDataBound

        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            Dim wid As Literal
            Dim bi As Label
            bi = DirectCast(e.Item.FindControl("bi"), Label)
            wid = DirectCast(e.Item.FindControl("Wid"), Literal)
            ' The repeater is bound to a SqlDataReader, so each DataItem is a DbDataRecord rather
            ' than a DataRowView.
            Dim datar As DbDataRecord = DirectCast(e.Item.DataItem, DbDataRecord)
            ' With GameNum 30 and a total of 120 this gives 0.25, which FormatPercent shows as 25%
            ' with the regional decimal places; both controls get the same text.
            wid.Text = FormatPercent(CInt(datar.Item("GameNum")) / CInt(Session("sum")))
            bi.Text = FormatPercent(CInt(datar.Item("GameNum")) / CInt(Session("sum")))
        End If
    End Sub
End Class
