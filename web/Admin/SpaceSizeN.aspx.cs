/*
 * Admin page that requires the admin check and role 6001. Its helper totals the bytes of every
 * file under a folder.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.IO;


public partial class Admin_SpaceSizeN : System.Web.UI.Page
{
    private void Page_Load(object sender, EventArgs e)
    {
        UserSite User = new UserSite();
        if (User.admin_NoTop(false))
        {
            return;
        }

        AdminSite adm = new AdminSite();
        if (!adm.AdminRole(6001))
        {
            Response.Redirect("Error.aspx");
        }
    }
    /// <summary>
    /// The method recurses into each subdirectory. A folder with a 100-byte file and a subfolder
    /// holding a 50-byte file returns 150, and an empty folder returns 0.
    /// </summary>
    public long GetFilesSize(string path)
    {
        DirectoryInfo directory = new DirectoryInfo(path);
        long size = 0;
        foreach (FileSystemInfo fsi in directory.GetFileSystemInfos())
        {
            if (fsi is FileInfo)
                size += ((FileInfo)fsi).Length;
            else
                size += GetFilesSize(fsi.FullName);
        }
        return size;
    }
}
