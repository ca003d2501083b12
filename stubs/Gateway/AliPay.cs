// Stand-in for the Alipay payment-gateway helper library (namespace Gateway, class AliPay), which
// can't be had here. Alipay.aspx.cs calls new AliPay().CreatUrl(...) with 21 strings and redirects
// the buyer to the URL it returns; that is all this gives. The parameter names are this stand-in's
// own, taken from the caller's comments on each argument.
using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Text;

namespace Gateway
{
    public class AliPay
    {
        const string Charset = "utf-8";

        // Builds the payment URL: gateway, then the non-empty parameters (and _input_charset) sorted by
        // name as name=value (URL-encoded), then sign = lower-case hex MD5 (UTF-8) of the sorted, unencoded
        // "name=value&..." string immediately followed by key, and sign_type=MD5. The key itself is not sent.
        public string CreatUrl(string gateway, string service, string partner, string sign_type,
            string out_trade_no, string subject, string body, string quantity, string price,
            string show_url, string seller_email, string key, string return_url, string notify_url,
            string logistics_type, string logistics_fee, string logistics_payment,
            string logistics_type_1, string logistics_fee_1, string logistics_payment_1,
            string buyer_pays_logistics)
        {
            if (!string.IsNullOrEmpty(sign_type) && !string.Equals(sign_type, "MD5", StringComparison.OrdinalIgnoreCase))
                throw new ArgumentException("Only MD5 signing is supported.", "sign_type");

            SortedDictionary<string, string> fields = new SortedDictionary<string, string>(StringComparer.Ordinal);
            Add(fields, "service", service);
            Add(fields, "partner", partner);
            Add(fields, "out_trade_no", out_trade_no);
            Add(fields, "subject", subject);
            Add(fields, "body", body);
            Add(fields, "quantity", quantity);
            Add(fields, "price", price);
            Add(fields, "show_url", show_url);
            Add(fields, "seller_email", seller_email);
            Add(fields, "return_url", return_url);
            Add(fields, "notify_url", notify_url);
            Add(fields, "logistics_type", logistics_type);
            Add(fields, "logistics_fee", logistics_fee);
            Add(fields, "logistics_payment", logistics_payment);
            Add(fields, "logistics_type_1", logistics_type_1);
            Add(fields, "logistics_fee_1", logistics_fee_1);
            Add(fields, "logistics_payment_1", logistics_payment_1);
            Add(fields, "buyer_pays_logistics", buyer_pays_logistics);
            Add(fields, "_input_charset", Charset);

            StringBuilder signed = new StringBuilder();
            StringBuilder query = new StringBuilder();
            foreach (KeyValuePair<string, string> field in fields)
            {
                if (signed.Length > 0)
                {
                    signed.Append('&');
                    query.Append('&');
                }
                signed.Append(field.Key).Append('=').Append(field.Value);
                query.Append(Uri.EscapeDataString(field.Key)).Append('=').Append(Uri.EscapeDataString(field.Value));
            }
            string sign = Md5Hex(signed.ToString() + (key ?? string.Empty));
            query.Append("&sign=").Append(sign).Append("&sign_type=MD5");

            string url = gateway ?? string.Empty;
            if (!(url.EndsWith("?") || url.EndsWith("&")))
                url += url.IndexOf('?') >= 0 ? "&" : "?";
            return url + query.ToString();
        }

        static void Add(IDictionary<string, string> fields, string name, string value)
        {
            if (!string.IsNullOrEmpty(value))
                fields[name] = value;
        }

        static string Md5Hex(string text)
        {
            byte[] hash;
            using (MD5 md5 = MD5.Create())
                hash = md5.ComputeHash(Encoding.GetEncoding(Charset).GetBytes(text));
            StringBuilder hex = new StringBuilder(hash.Length * 2);
            foreach (byte b in hash)
                hex.Append(b.ToString("x2"));
            return hex.ToString();
        }
    }
}
