/*
 * Adds a style template with a preview image. Page_Load requires login and role 5001.
 * Button1_Click accepts an image of at most about 200 KB whose MIME type and extension are both in
 * its lists, and saves it under ../Picture with a timestamp-plus-random name. It then writes a
 * 180-pixel-wide thumbnail prefixed x_, deletes the uploaded original, and inserts a wang_Style
 * row pointing at the thumbnail. Ticking moren first clears the previous default.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.IO;
using System.Drawing;
using System.Drawing.Imaging;

public partial class Admin_dr : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite User = new UserSite();
        if (User.admin_NoTop(false))
        {
            return;
        }
        AdminSite adm = new AdminSite();
        if (!adm.AdminRole(5001))
        {
            Response.Redirect("Error.aspx");
        }
    }
    protected void Button1_Click(object sender, EventArgs e)
    {
        AdminSite Admin_SQL = new AdminSite(); //数据处理

        // Integer division truncates. 205,000 bytes gives 200 and is accepted, and anything up to
        // 206,847 bytes still passes.
        if (FileUp.PostedFile.ContentLength / 1024 <= 200)
        {
            string strType = "image/pjpeg,image/jpeg,image/gif,image/bmp,image/x-png,image/png";
            string[] filetype = strType.Split(',');
            bool typeok = false;
            // The reported content type must equal one list entry exactly, since == compares
            // ordinally and case-sensitively.
            for (int i = 0; i < filetype.Length; i++)
            {
                if (FileUp.PostedFile.ContentType.ToString() == filetype[i])
                {
                    typeok = true;
                    break;
                }
            }
            string fileExt = System.IO.Path.GetExtension(FileUp.PostedFile.FileName.ToString()).ToLower();
            string[] exttype = { ".jpg", ".jpeg", ".gif", ".bmp", ".png" };
            // The extension is checked only after the type passed, so both must match for the
            // upload to proceed.
            if (typeok && Array.IndexOf(exttype, fileExt) < 0)
            {
                typeok = false;
            }
            if (typeok)
            {
                string File1 = FileUp.PostedFile.FileName.ToString();
                Random myRandom = new Random();
                string Pic = "";
                // The name is the year, zero-padded month, day and hour, then the unpadded minute,
                // second and millisecond. A random number from 1000 to 9998 (Next's upper bound is
                // exclusive) and the lower-cased extension follow.
                Pic = DateTime.Now.Year.ToString();
                Pic = Pic + DateTime.Now.Month.ToString().PadLeft(2, '0');
                Pic = Pic + DateTime.Now.Day.ToString().PadLeft(2, '0');
                Pic = Pic + DateTime.Now.Hour.ToString().PadLeft(2, '0');
                Pic = Pic + DateTime.Now.Minute.ToString();
                Pic = Pic + DateTime.Now.Second.ToString();
                 Pic = Pic + DateTime.Now.Millisecond.ToString();
                Pic = Pic + myRandom.Next(1000, 9999).ToString();
                Pic = Pic + fileExt;
                // w_Pic is the relative web path stored in the database and p_Pic the physical
                // path of the thumbnail. Pic becomes the physical path of the uploaded original.
                string w_Pic = "../Picture/" + "x_" + Pic;
                string p_Pic = Server.MapPath("../Picture/") + "x_" + Pic;
                Pic=Server.MapPath("../Picture/")+Pic;
                FileUp.PostedFile.SaveAs(Pic);
                MakeThumbnail(Pic, p_Pic, 180, 200);
                // Only the x_ thumbnail stays on disk once the original has been resized.
                System.IO.File.Delete(Pic);
                string n = Admin_SQL.FiltChar(Mname.Text);
                string p = Admin_SQL.FiltChar(Path.Text);
                if (moren.Checked)
                {
                    // Resets the current default before inserting the new row with IsDefault 1, so
                    // this path leaves only the new template flagged as default.
                    File1 = "update wang_Style set IsDefault=0 where IsDefault=1";
                    Admin_SQL.SQL_Execute(File1);
                    File1 = "insert wang_Style (StylePic,StyleTitle,StylePath,IsDefault) values ('" + w_Pic + "','" + n + "','" + p + "','1')";
                }
                else
                {
                    File1 = "insert wang_Style (StylePic,StyleTitle,StylePath,IsDefault) values ('" + w_Pic + "','" + n + "','" + p + "','0')";
                }
                Admin_SQL.SQL_Execute(File1);
                Literal1.Text = Admin_SQL.ErrStr("系统提示信息", "恭喜您！添加模板成功!<br/>预览图上传成功！", "errre", false);
                return;
            }
            else
                Literal1.Text = Admin_SQL.ErrStr("系统提示信息", "上传的图片格式不正确！<br/>支持的格式有：JPG  GIF  BMP  PNG", "errre", false);
        }
        else
            Literal1.Text = Admin_SQL.ErrStr("系统提示信息", "上传预览图的大小不能超过200KB", "errre", false);
    }
    //生成缩略图
    public void MakeThumbnail(string originalImagePath, string thumbnailPath, int width, int height)
    {
        // The thumbnail width is the width argument. The height comes from the source's aspect
        // ratio, so the height argument does not shape the result.
        System.Drawing.Image originalImage = System.Drawing.Image.FromFile(originalImagePath);        
        int towidth = width;
        int toheight = height;
        int x = 0;
        int y = 0;
        int ow = originalImage.Width;
        int oh = originalImage.Height;
        // Multiplying before dividing keeps precision until the final truncation. A 900×600 source
        // at width 180 gives 120, and a 1000×333 source gives 59.
        toheight = originalImage.Height * width / originalImage.Width;

        //新建一个bmp图片 
        System.Drawing.Image bitmap = new System.Drawing.Bitmap(towidth, toheight);
        //新建一个画板 
        System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(bitmap);
        //设置高质量插值法 
        g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.High;
        //设置高质量,低速度呈现平滑程度 
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
        //清空画布并以透明背景色填充
        g.Clear(System.Drawing.Color.Transparent);
        // Draws the whole source rectangle scaled into the full target rectangle, on the
        // transparent-cleared canvas.
        g.DrawImage(originalImage, new Rectangle(0, 0, towidth, toheight), new Rectangle(x, y, ow, oh), GraphicsUnit.Pixel);
        bitmap.Save(thumbnailPath);
        /*-----------释放资源开始-----------*/
        originalImage.Dispose();
        g.Dispose();
    }
}
