/*
 * Admin page for the site's advertising. Two buttons each replace a fixed banner image, and a
 * third writes a floating ad script into App_Themes. The banner buttons check size, MIME type and
 * extension, save the upload under a temporary d-prefixed name in Picture, let MakeThumbnail
 * redraw it 591 pixels wide under the fixed name, then delete the temporary file. BtnDuiLian saves
 * its upload under a time-and-random name. When G_QiY is checked it embeds an image or Flash tag
 * in a script that keeps two copies floating at the window's left and right; otherwise the script
 * is a single comment line.
 */
#pragma warning disable 1591

using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Text;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;

/// <summary>
/// 广告图片上传及浮动广告脚本生成页。
/// </summary>
public class Admin_AddGuang : Page, IRequiresSessionState {

    protected HtmlHead Head1;
    protected FileUpload UpPhoto1;
    protected Button btnSave1;
    protected FileUpload UpPhoto2;
    protected Button btnSave2;
    protected RadioButtonList G_LeiX;
    protected FileUpload UpPhoto3;
    protected TextBox G_kuan;
    protected TextBox G_gao;
    protected TextBox G_link;
    protected TextBox G_tishi;
    protected RadioButtonList G_MuB;
    protected CheckBox G_QiY;
    protected Button BtnDuiLian;
    protected HtmlForm form1;

    protected void Page_Load(object sender, EventArgs e) {
        UserSite userSite = new UserSite();
        userSite.admin_NoTop(false);
    }

    protected void btnSave1_Click(object sender, EventArgs e) {
        if (!UpPhoto1.HasFile) {
            Response.Write("<script>alert('请选择上传图片');</script>");
            return;
        }
        // Integer division rounds down, so 205823 bytes still gives 200 and passes, while 205824
        // gives 201 and is refused.
        if (UpPhoto1.PostedFile.ContentLength / 1024 > 200) {
            Response.Write("<script>alert('上传图片的大小不能超过200K');</script>");
            return;
        }
        // image/pjpeg is the type some browsers report for JPEG files.
        string[] allowedTypes = "image/pjpeg,image/jpeg".Split(',');
        bool isAllowed = false;
        foreach (string allowedType in allowedTypes) {
            if (UpPhoto1.PostedFile.ContentType.ToString() == allowedType) {
                isAllowed = true;
                break;
            }
        }
        // Both the reported MIME type and the lower-cased extension must match: a .JPG sent as
        // image/jpeg passes, a .jpg sent as image/png does not.
        if (!isAllowed || Array.IndexOf(new[] { ".jpg", ".jpeg" }, Path.GetExtension(UpPhoto1.PostedFile.FileName).ToLower()) < 0) {
            Response.Write("<script>alert('上传图片的格式必须为.jpg格式');</script>");
            return;
        }
        string targetName = "01.jpg";
        string thumbnailPath = Server.MapPath("../Picture/") + targetName;
        // MapPath returns a path ending in d with no trailing separator, so appending 01.jpg gives
        // the temporary file d01.jpg beside the final Picture/01.jpg.
        string uploadPath = Server.MapPath("../Picture/d") + targetName;
        UpPhoto1.PostedFile.SaveAs(uploadPath);
        MakeThumbnail(uploadPath, thumbnailPath, 591, 81);
        // The delete can succeed because MakeThumbnail has already disposed the source image,
        // which Image.FromFile keeps locked while open.
        File.Delete(uploadPath);
        Response.Write("<script>alert('上传图片成功');</script>");
    }

    /// <summary>
    /// 按指定宽度等比缩放生成 JPEG 缩略图，高度按原图比例计算。
    /// </summary>
    public void MakeThumbnail(string originalImagePath, string thumbnailPath, int width, int height) {
        System.Drawing.Image original = System.Drawing.Image.FromFile(originalImagePath);
        int targetWidth = width;
        // Height follows the source's aspect ratio in integer math, multiplying first: a 1182×162
        // source gives 162*591/1182 = 81, and an 800×600 one gives 354600/800 = 443.
        int targetHeight = original.Height * width / original.Width;
        Bitmap bitmap = new Bitmap(targetWidth, targetHeight);
        Graphics graphics = Graphics.FromImage(bitmap);
        graphics.InterpolationMode = InterpolationMode.High;
        graphics.SmoothingMode = SmoothingMode.HighQuality;
        graphics.Clear(Color.Transparent);
        // The whole source rectangle is scaled into the whole target, so nothing is cropped.
        graphics.DrawImage(original,
            new Rectangle(0, 0, targetWidth, targetHeight),
            new Rectangle(0, 0, original.Width, original.Height),
            GraphicsUnit.Pixel);
        bitmap.Save(thumbnailPath, ImageFormat.Jpeg);
        original.Dispose();
        graphics.Dispose();
    }

    protected void btnSave2_Click(object sender, EventArgs e) {
        if (!UpPhoto2.HasFile) {
            Response.Write("<script>alert('请选择上传图片');</script>");
            return;
        }
        if (UpPhoto2.PostedFile.ContentLength / 1024 > 200) {
            Response.Write("<script>alert('上传图片的大小不能超过200K');</script>");
            return;
        }
        string[] allowedTypes = "image/pjpeg,image/jpeg".Split(',');
        bool isAllowed = false;
        foreach (string allowedType in allowedTypes) {
            if (UpPhoto2.PostedFile.ContentType.ToString() == allowedType) {
                isAllowed = true;
                break;
            }
        }
        if (!isAllowed || Array.IndexOf(new[] { ".jpg", ".jpeg" }, Path.GetExtension(UpPhoto2.PostedFile.FileName).ToLower()) < 0) {
            Response.Write("<script>alert('上传图片的格式必须为.jpg格式');</script>");
            return;
        }
        // Same flow as btnSave1, writing Picture/02.jpg through the temporary d02.jpg.
        string targetName = "02.jpg";
        string thumbnailPath = Server.MapPath("../Picture/") + targetName;
        string uploadPath = Server.MapPath("../Picture/d") + targetName;
        UpPhoto2.PostedFile.SaveAs(uploadPath);
        MakeThumbnail(uploadPath, thumbnailPath, 591, 81);
        File.Delete(uploadPath);
        Response.Write("<script>alert('上传图片成功');</script>");
    }

    protected void BtnDuiLian_Click(object sender, EventArgs e) {
        string picturePath = "";
        AdminSite adminSite = new AdminSite();
        StringBuilder script = new StringBuilder();
        // SelectedIndex selects the ad kind: 0 builds an image tag and 1 a Flash embed; any other
        // index, including -1 when nothing is picked, leaves adHtml empty.
        int adType = G_LeiX.SelectedIndex;
        string adWidth = adminSite.FiltChar(G_kuan.Text);
        string adHeight = adminSite.FiltChar(G_gao.Text);
        string adLink = adminSite.FiltChar(G_link.Text);
        string adTitle = adminSite.FiltChar(G_tishi.Text);
        string adTarget = G_MuB.SelectedValue;
        // If either size is empty, both fall back to 80×250, so a width of 120 with no height also
        // becomes 80 wide.
        if (adWidth == "" || adHeight == "") {
            adWidth = "80";
            adHeight = "250";
        }

        // With no file the script is only a comment line: if G_QiY is checked the handler stops
        // and leaves a.js as it was, and if unchecked a.js is overwritten with that comment.
        if (!UpPhoto3.HasFile) {
            script.Append("//禁用广告");
            if (G_QiY.Checked) {
                return;
            }
        } else {
            if (UpPhoto3.PostedFile.ContentLength / 1024 > 200) {
                Response.Write("<script>alert('上传图片的大小不能超过200K');</script>");
                return;
            }
            // This upload also accepts GIF, BMP, PNG and Flash, under the same MIME-plus-extension
            // rule.
            string[] allowedTypes = "image/pjpeg,image/jpeg,image/gif,image/bmp,image/x-png,image/png,application/x-shockwave-flash".Split(',');
            bool isAllowed = false;
            foreach (string allowedType in allowedTypes) {
                if (UpPhoto3.PostedFile.ContentType.ToString() == allowedType) {
                    isAllowed = true;
                    break;
                }
            }
            if (!isAllowed || Array.IndexOf(new[] { ".jpg", ".jpeg", ".gif", ".bmp", ".png", ".swf" }, Path.GetExtension(UpPhoto3.PostedFile.FileName).ToLower()) < 0) {
                Response.Write("<script>alert('上传图片的格式必须为.jpg格式');</script>");
                return;
            }

            string fileName = UpPhoto3.PostedFile.FileName;
            Random random = new Random();
            // The new name is year, zero-padded month, day and hour, then unpadded minute, second
            // and millisecond, so its length varies.
            string newName = DateTime.Now.Year.ToString();
            newName += DateTime.Now.Month.ToString().PadLeft(2, '0');
            newName += DateTime.Now.Day.ToString().PadLeft(2, '0');
            newName += DateTime.Now.Hour.ToString().PadLeft(2, '0');
            newName += DateTime.Now.Minute.ToString();
            newName += DateTime.Now.Second.ToString();
            newName += DateTime.Now.Millisecond.ToString();
            // Next excludes its upper bound, so this adds 1000 to 9998.
            newName += random.Next(1000, 9999).ToString();
            // Takes the text from the last dot, keeping the original case, so a.b.PNG ends in
            // .PNG; the extension check above ensures a dot exists.
            newName += fileName.Substring(fileName.LastIndexOf("."));
            picturePath = "Picture/" + newName;
            UpPhoto3.PostedFile.SaveAs(Server.MapPath("../Picture/") + newName);

            string adHtml = "";
            if (G_QiY.Checked) {
                if (adType == 0) {
                    // An image ad refuses a Flash upload, and the Flash branch below refuses
                    // anything else.
                    if (UpPhoto3.PostedFile.ContentType.ToString() == "application/x-shockwave-flash") {
                        Response.Write("<script>alert('操作错误！请您选择正确的上传文件格式！');</script>");
                        return;
                    }
                    // adHtml is written twice into the script below, once inside each floating
                    // div.
                    adHtml = "<a href=" + adLink + " target=" + adTarget + "><img src=" + picturePath
                        + " border=0 width=" + adWidth + " height=" + adHeight + " title=" + adTitle + "></a>";
                } else if (adType == 1) {
                    if (UpPhoto3.PostedFile.ContentType.ToString() != "application/x-shockwave-flash") {
                        Response.Write("<script>alert('操作错误！请您选择正确的上传文件格式！');</script>");
                        return;
                    }
                    adHtml = "<a href=" + adLink + " target=" + adTarget + "><embed src=" + picturePath
                        + " width=" + adWidth + " height=" + adHeight
                        + " quality=high pluginspage=http://www.macromedia.com/go/getflashplayer type=application/x-shockwave-flash wmode=transparent></embed></a>";
                }
                // Each generated line ends in \r; close_float_right hides both floating divs.
                script.Append("function close_float_right(){\r");
                script.Append("divStayTopLeft.style.visibility='hidden';\r");
                script.Append("divStayTopRight.style.visibility='hidden';\r");
                script.Append("}\r");
                script.Append("var online= new Array();\r");
                // document.layers exists only in old Netscape browsers, where the div wrappers are
                // skipped.
                script.Append("if (!document.layers)\r");
                script.Append("document.write('<div id=divStayTopLeft style=position:absolute;visibility:visible>')\r");
                script.Append("document.write('" + adHtml + "')\r");
                // verticalpos is frombottom when JSFX_FloatTopDiv runs, so the fromtop branches in
                // ml, ml1 and the float loops are not taken.
                script.Append("var verticalpos='frombottom'\r");
                script.Append("if (!document.layers)\r");
                script.Append("document.write('</div>')\r");
                script.Append("if (!document.layers)\r");
                script.Append("document.write('<div id=divStayTopRight style=position:absolute;visibility: visible>')\r");
                script.Append("document.write('" + adHtml + "')\r");
                script.Append("var verticalpos='frombottom'\r");
                script.Append("if (!document.layers)\r");
                script.Append("document.write('</div>')\r");
                script.Append("function JSFX_FloatTopDiv()\r");
                script.Append("{\r");
                script.Append("var startX =2;\r");
                script.Append("var startY = 400;\r");
                // The left div sits at x 2 and the right one 108 pixels short of the screen width,
                // both aimed 400 pixels above the bottom of the visible area.
                script.Append("var startRightX =window.screen.width-108;\r");
                script.Append("var startRightY = 400;\r");
                script.Append("var ns = (navigator.appName.indexOf('Netscape') != -1);\r");
                script.Append("var d = document;\r");
                script.Append("function ml(id)\r");
                script.Append("{\r");
                // ml finds the element with whichever lookup the browser supports and gives it sP,
                // which sets left and top.
                script.Append("var el=d.getElementById?d.getElementById(id):d.all?d.all[id]:d.layers[id];\r");
                script.Append("if(d.layers)el.style=el;\r");
                script.Append("el.sP=function(x,y){this.style.left=x;this.style.top=y;};\r");
                script.Append("el.x = startX;\r");
                script.Append("if (verticalpos=='fromtop')\r");
                script.Append("el.y = startY;\r");
                script.Append("else{\r");
                script.Append("el.y = ns ? pageYOffset + innerHeight : document.body.scrollTop + document.body.clientHeight;\r");
                script.Append("el.y -= startY;\r");
                script.Append("}\r");
                script.Append("return el;\r");
                script.Append("}\r");
                script.Append("window.stayTopLeft=function()\r");
                script.Append("{\r");
                script.Append("if (verticalpos=='fromtop'){\r");
                script.Append("var pY = ns ? pageYOffset : document.body.scrollTop;\r");
                script.Append("ftlObj.y += (pY + startY - ftlObj.y)/8;\r");
                script.Append("}\r");
                script.Append("else{\r");
                script.Append("var pY = ns ? pageYOffset + innerHeight : document.body.scrollTop + document.body.clientHeight;\r");
                // Each tick moves the div an eighth of the way to its target and reschedules
                // itself every 10 ms: with the target at 600 and the div at 520, it moves 10 to
                // 530.
                script.Append("ftlObj.y += (pY - startY - ftlObj.y)/8;\r");
                script.Append("}\r");
                script.Append("ftlObj.sP(ftlObj.x, ftlObj.y);\r");
                script.Append("setTimeout('stayTopLeft()', 10);\r");
                script.Append("}\r");
                // ftlObj and ftlObj1 are globals assigned without var, and the stay functions read
                // them on every tick.
                script.Append("ftlObj = ml('divStayTopLeft');\r");
                script.Append("stayTopLeft();\r");
                script.Append("function ml1(id)\r");
                script.Append("{\r");
                script.Append("var el=d.getElementById?d.getElementById(id):d.all?d.all[id]:d.layers[id];\r");
                script.Append("if(d.layers)el.style=el;\r");
                script.Append("el.sP=function(x,y){this.style.left=x;this.style.top=y;};\r");
                script.Append("el.x = startRightX;\r");
                script.Append("if (verticalpos=='fromtop')\r");
                script.Append("el.y = startRightY;\r");
                script.Append("else{\r");
                script.Append("el.y = ns ? pageYOffset + innerHeight : document.body.scrollTop + document.body.clientHeight;\r");
                script.Append("el.y -= startRightY;\r");
                script.Append("}\r");
                script.Append("return el;\r");
                script.Append("}\r");
                script.Append("window.stayTopRight=function()\r");
                script.Append("{\r");
                script.Append("if (verticalpos=='fromtop'){\r");
                script.Append("var pY = ns ? pageYOffset : document.body.scrollTop;\r");
                script.Append("ftlObj1.y += (pY + startRightY - ftlObj.y)/8;\r");
                script.Append("}\r");
                script.Append("else{\r");
                script.Append("var pY = ns ? pageYOffset + innerHeight : document.body.scrollTop + document.body.clientHeight;\r");
                script.Append("ftlObj1.y += (pY - startRightY - ftlObj1.y)/8;\r");
                script.Append("}\r");
                script.Append("ftlObj1.sP(ftlObj1.x, ftlObj1.y);\r");
                script.Append("setTimeout('stayTopRight()', 10);\r");
                script.Append("}\r");
                script.Append("ftlObj1 = ml1('divStayTopRight');\r");
                script.Append("stayTopRight();\r");
                script.Append("}\r");
                script.Append("JSFX_FloatTopDiv();");
            } else {
                script.Append("//禁用广告");
            }
        }

        // The whole file is rewritten on each save, so only the latest ad script remains.
        File.WriteAllText(Server.MapPath(" ../App_Themes/a.js"), script.ToString());
        Response.Write("<script>alert('添加广告成功！');</script>");
    }
}
