public partial class Admin_PayMentManage {
    protected System.Web.UI.WebControls.GridView grvPayMent;
    protected System.Web.UI.WebControls.TextBox txtPayMentName;
    protected System.Web.UI.WebControls.TextBox txtPayMentDetail;
    protected System.Web.UI.WebControls.FileUpload UpPhoto;
}
