// Stand-in for the ChinaBank online-payment security library (cn.com.chinabank.CBSecurity), which
// can't be had here. Receive.aspx.cs calls MD5Util.verifyMD5(order fields + key, v_md5info) to check
// the digital fingerprint of the bank's answer; that is all this gives.
using System;
using System.Security.Cryptography;
using System.Text;

namespace cn.com.chinabank.CBSecurity
{
    public class MD5Util
    {
        // True when the upper-case hex MD5 (UTF-8 bytes) of text equals digest, compared case-insensitively.
        public static bool verifyMD5(string text, string digest)
        {
            if (digest == null)
                return false;
            byte[] hash;
            using (MD5 md5 = MD5.Create())
                hash = md5.ComputeHash(Encoding.UTF8.GetBytes(text ?? string.Empty));
            StringBuilder hex = new StringBuilder(hash.Length * 2);
            foreach (byte b in hash)
                hex.Append(b.ToString("X2"));
            return string.Equals(hex.ToString(), digest, StringComparison.OrdinalIgnoreCase);
        }
    }
}
