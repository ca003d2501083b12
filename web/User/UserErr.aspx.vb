Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic

Partial Class User_UserErr
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Any id outside 1 to 9, including 0, falls through to Case Else; an id that is not a
        ' number makes CInt throw before a case is chosen.
        Select Case CInt(Request.QueryString("id"))
            Case 1
                tishi.Text = "对不起，修改密码失败，输入原密码错误！"
                zhuanxiang.NavigateUrl = "javascript:window.history.go(-1);"
            Case 2
                ' The new password is read from Session("mm"), HTML-encoded for display, and
                ' removed at once so a reload of this page no longer shows it.
                tishi.Text = "对不起，修改代练吧信息和密码成功！<br/>请记忆新密码：" & Server.HtmlEncode(Session("mm"))
                Session.Remove("mm")
                zhuanxiang.NavigateUrl = "javascript:window.history.go(-1);"
            Case 3
                tishi.Text = "恭喜您，修改代练吧信息成功！"
                zhuanxiang.NavigateUrl = "javascript:window.history.go(-1);"
            Case 4
                tishi.Text = "恭喜您，修改当前使用汇款帐号成功！"
                zhuanxiang.NavigateUrl = "javascript:window.history.go(-1);"
            Case 5
                tishi.Text = "对不起，由于您的错误操作造成了本站未知错误！"
                zhuanxiang.NavigateUrl = "javascript:window.history.go(-1);"
            Case 6
                tishi.Text = "恭喜您，回复留言成功！"
                ' Cases 6, 7 and 8 link to a fixed page instead of going one step back in history;
                ' the reply handler in UserManageShow redirects here with id 6 and the send
                ' handler in UserManageSend with id 7.
                zhuanxiang.NavigateUrl = "UserManage.aspx"
            Case 7
                tishi.Text = "恭喜您，信息发送成功！"
                zhuanxiang.NavigateUrl = "UserManageSend.aspx"
            Case 8
                tishi.Text = "恭喜您，公告发布成功！"
                zhuanxiang.NavigateUrl = "AnnouncementAdd.aspx"
            Case 9
                tishi.Text = "恭喜您，公告修改成功！"
                zhuanxiang.NavigateUrl = "javascript:window.history.go(-1);"
            Case Else
                tishi.Text = "系统出现未知错误，请您正确操作！"
                zhuanxiang.NavigateUrl = "javascript:window.history.go(-1);"
        End Select
    End Sub
End Class
