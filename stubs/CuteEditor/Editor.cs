// Stand-in for the CuteEditor rich-text editor control (CuteEditor.Editor), which can't be had here.
// The site's code only reads and sets Text (Width/Height come from WebControl), so this is a plain
// <textarea name="{UniqueID}"> holding the HTML-encoded Text; the posted value comes back as Text
// (IPostBackDataHandler) and Text is kept in view state between postbacks.
using System.Collections.Specialized;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace CuteEditor
{
    [ValidationProperty("Text")]
    public class Editor : WebControl, IPostBackDataHandler
    {
        public Editor() : base(HtmlTextWriterTag.Textarea)
        {
        }

        // The edited HTML text.
        public virtual string Text
        {
            get { return (string)ViewState["Text"] ?? string.Empty; }
            set { ViewState["Text"] = value; }
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID);
            base.AddAttributesToRender(writer);
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            // Browsers drop one newline right after <textarea>; write one so a leading newline of Text survives.
            writer.Write("\r\n");
            HttpUtility.HtmlEncode(Text, writer);
        }

        bool IPostBackDataHandler.LoadPostData(string postDataKey, NameValueCollection postCollection)
        {
            string posted = postCollection[postDataKey];
            if (posted == null || posted == Text)
                return false;
            Text = posted;
            return true;
        }

        void IPostBackDataHandler.RaisePostDataChangedEvent()
        {
        }
    }
}
