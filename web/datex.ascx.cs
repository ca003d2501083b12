using System;

/// Date picker user control (web/datex.ascx): the chosen date goes, as yyyy-MM-dd, into the
/// HiddenField "hidd" that its pages read through FindControl("hidd"). It starts at today so an
/// untouched form still posts a date.
public partial class datex : System.Web.UI.UserControl
{
    protected void Page_Load(object sender, EventArgs e)
    {
        if (string.IsNullOrEmpty(hidd.Value))
        {
            hidd.Value = DateTime.Today.ToString("yyyy-MM-dd");
        }
    }
}
