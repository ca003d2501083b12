using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;

/// <summary>
/// 把验证字符串(Validator)画成图片，登录页的验证码图片指向这里
/// </summary>
public partial class Admin_ValidateImage : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        string sValidator = Request.QueryString["Validator"] ?? "";
        using (Bitmap image = new Bitmap(sValidator.Length * 14 + 10, 24))
        using (Graphics g = Graphics.FromImage(image))
        using (Font font = new Font(FontFamily.GenericSansSerif, 13, FontStyle.Bold))
        using (MemoryStream ms = new MemoryStream())
        {
            g.Clear(Color.White);
            g.DrawString(sValidator, font, Brushes.DarkBlue, 3, 2);
            g.DrawRectangle(Pens.Silver, 0, 0, image.Width - 1, image.Height - 1);
            image.Save(ms, ImageFormat.Png);
            Response.ClearContent();
            Response.ContentType = "image/png";
            Response.BinaryWrite(ms.ToArray());
        }
    }
}
