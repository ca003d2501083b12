Partial Public Class User_User_index

    '''<summary>
    '''out 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents out As Global.System.Web.UI.WebControls.LinkButton
End Class
