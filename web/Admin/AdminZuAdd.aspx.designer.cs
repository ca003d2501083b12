public partial class Admin_AdminZuAdd {
    protected System.Web.UI.WebControls.TextBox RoleName;
    protected System.Web.UI.WebControls.CheckBoxList RoleList;
    protected System.Web.UI.WebControls.Literal Literal1;
}
