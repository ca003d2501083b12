Partial Public Class User_UserBills

    '''<summary>
    '''ddno 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ddno As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Button2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Button2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Datex1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Datex1 As Global.datex

    '''<summary>
    '''Button1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''list_all 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents list_all As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''GridView1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents GridView1 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''pagexx 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents pagexx As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''P_fist 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents P_fist As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''P_shang 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents P_shang As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''P_xia 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents P_xia As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''P_wei 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents P_wei As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''TOGO_text 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TOGO_text As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TOGO 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TOGO As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DropDownList1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DropDownList1 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''CardID 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CardID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CardName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CardName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Button3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Button3 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它之前，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
