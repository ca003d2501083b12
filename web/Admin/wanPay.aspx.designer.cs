using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_wanPay:System.Web.UI.Page {
    
    // -------------------------------------------------
    // Field Declarations:
    // -------------------------------------------------
    
    protected System.Web.UI.WebControls.LinkButton btnBank;
    
    protected System.Web.UI.WebControls.LinkButton btnOnline;
    
    protected System.Web.UI.WebControls.LinkButton btnOrder;
    
    protected System.Web.UI.WebControls.LinkButton btnNoOrder;
    
    protected System.Web.UI.WebControls.GridView grvOrder;
    
    protected System.Web.UI.WebControls.Label SumPage;
    
    protected System.Web.UI.WebControls.LinkButton FistPage;
    
    protected System.Web.UI.WebControls.LinkButton PrevPage;
    
    protected System.Web.UI.WebControls.LinkButton NextPage;
    
    protected System.Web.UI.WebControls.LinkButton LastPage;
    
    protected System.Web.UI.WebControls.Label FenList;
    
    protected System.Web.UI.WebControls.TextBox FreePage;
    
    protected System.Web.UI.WebControls.Button GoToPage;
    
    protected System.Web.UI.WebControls.Button btnDelete;
    
    protected System.Web.UI.WebControls.TextBox txtBusinessID;
    
    protected System.Web.UI.WebControls.Button btnBusinessID;
    
    protected datex datex1;
    
    protected System.Web.UI.WebControls.Button btnPayTime;
    
    protected System.Web.UI.WebControls.TextBox txtBusiness;
    
    protected System.Web.UI.WebControls.DropDownList ddlBank;
    
    protected System.Web.UI.WebControls.TextBox txtPayName;
    
    protected System.Web.UI.WebControls.TextBox txtMoney;
    
    protected System.Web.UI.WebControls.TextBox txtPayTime;
    
    protected System.Web.UI.WebControls.RegularExpressionValidator RegularExpressionValidator1;
    
    protected System.Web.UI.WebControls.Button Button4;
    
    protected System.Web.UI.WebControls.Label labGameName;
    
    protected System.Web.UI.WebControls.Label labGameMessage;
    
    protected System.Web.UI.WebControls.Label labBGameID;
    
    protected System.Web.UI.WebControls.Label labGameTask;
    
    protected System.Web.UI.WebControls.Label labDelayTime;
    
    protected System.Web.UI.WebControls.Label labGameStart;
    
    protected System.Web.UI.WebControls.Label labModeTime;
    
    protected System.Web.UI.WebControls.Label labQQ;
    
    protected System.Web.UI.WebControls.Label labMobile;
    
    protected System.Web.UI.WebControls.Label labPhone;
    
    protected System.Web.UI.WebControls.Label labPracticeName;
    
    protected System.Web.UI.WebControls.Label labPracticeID;
    
    protected System.Web.UI.WebControls.Label labPay;
    
    protected System.Web.UI.WebControls.Label labCard;
    
    protected System.Web.UI.WebControls.Label labAgreemet;
    
    protected System.Web.UI.WebControls.LinkButton linkBtn;
    
    protected System.Web.UI.WebControls.Panel panOrder;
    
    protected System.Web.UI.HtmlControls.HtmlForm form1;
}
