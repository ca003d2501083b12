Option Strict On
Option Explicit On


Partial Public Class User_Announcement

    '''<summary>
    '''GridView1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents GridView1 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pagexx 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents pagexx As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''P_fist 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents P_fist As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''P_shang 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents P_shang As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''P_xia 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents P_xia As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''P_wei 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents P_wei As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''TOGO_text 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TOGO_text As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TOGO 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TOGO As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
