' Calls UserSite.OutTime on each load and UserSite.OutLogin when the out button is clicked; the
' page has no other logic.
Partial Public Class User_User_index
    Inherits System.Web.UI.Page
    Dim User_Cookie As New UserSite
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        User_Cookie.OutTime()
    End Sub

    Protected Sub out_Click(ByVal sender As Object, ByVal e As EventArgs) Handles out.Click
        User_Cookie.OutLogin()
    End Sub
End Class
