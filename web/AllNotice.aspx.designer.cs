public partial class AllNotice {
    protected System.Web.UI.WebControls.GridView grvMoveMent;
    protected System.Web.UI.WebControls.LinkButton btnFirst;
    protected System.Web.UI.WebControls.LinkButton btnPrev;
    protected System.Web.UI.WebControls.LinkButton btnNext;
    protected System.Web.UI.WebControls.LinkButton btnLast;
    protected System.Web.UI.WebControls.Label labCurrentIndex;
    protected System.Web.UI.WebControls.TextBox txtGoPage;
    protected System.Web.UI.WebControls.Button btnGO;
}
