public partial class Question {
    protected System.Web.UI.WebControls.Label labHelpTitle;
    protected System.Web.UI.WebControls.Label labHelpBody;
    protected System.Web.UI.WebControls.Label labDate;
}
