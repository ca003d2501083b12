Partial Public Class User_GameDataSum

    '''<summary>
    '''Literal1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Literal1 As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''Repeater1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Repeater1 As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
