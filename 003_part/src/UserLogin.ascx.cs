using System;

/// Login box user control of DeskTop.Master (field "user"); its markup and behaviour come later.
public partial class UserLogin : System.Web.UI.UserControl
{
    protected void Page_Load(object sender, EventArgs e)
    {
    }
}
