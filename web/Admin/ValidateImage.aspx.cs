/*
 * Renders Session["Validator"] as a PNG with one dark blue character in each 18-pixel cell on
 * white and a silver border. It is sent with caching off, so each request draws the current
 * string.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;

/// <summary>
/// 把登录页存在会话里的验证字符串(Session["Validator"])画成图片，登录页的验证码图片指向这里
/// </summary>
public partial class Admin_ValidateImage : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        string sValidator = Session["Validator"] as string ?? "";
        // Width is 18 pixels per character plus 10, so four characters give an image 82 by 24
        // pixels. A missing or empty value gives a blank image 10 pixels wide.
        using (Bitmap image = new Bitmap(sValidator.Length * 18 + 10, 24))
        using (Graphics g = Graphics.FromImage(image))
        using (Font font = new Font(FontFamily.GenericSansSerif, 13, FontStyle.Bold))
        using (MemoryStream ms = new MemoryStream())
        {
            g.Clear(Color.White);
            for (int i = 0; i < sValidator.Length; i++)
            {
                g.DrawString(sValidator[i].ToString(), font, Brushes.DarkBlue, 3 + 18 * i, 2);
            }
            // Using Width - 1 and Height - 1 keeps the right and bottom edges inside the bitmap.
            g.DrawRectangle(Pens.Silver, 0, 0, image.Width - 1, image.Height - 1);
            image.Save(ms, ImageFormat.Png);
            // Clearing the buffered content leaves only the PNG bytes in the response.
            Response.ClearContent();
            Response.ContentType = "image/png";
            Response.Cache.SetCacheability(System.Web.HttpCacheability.NoCache);
            Response.BinaryWrite(ms.ToArray());
        }
    }
}
