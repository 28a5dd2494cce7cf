// Stand-in for TalraLix.SelleRix, an outside document-viewer control that can't be had here. It
// views nothing: it renders the document type and the URLs that it was set to.
using System.Web;
using System.Web.UI;

namespace TalraLix
{
    public class SelleRix : Control
    {
        public enum DocumentType
        {
            Word,
            Excel,
            HTMLReadOnly,
            Txt
        }

        public DocumentType InitializationType { get; set; }

        public string FileURL { get; set; }

        public string FileTransURL { get; set; }

        protected override void Render(HtmlTextWriter writer)
        {
            writer.Write("<div id=\"{0}\" class=\"sellerix\" data-document-type=\"{1}\"><a class=\"file\" href=\"{2}\">{2}</a> <a class=\"download\" href=\"{3}\">{3}</a></div>",
                ClientID, InitializationType, HttpUtility.HtmlAttributeEncode(FileURL), HttpUtility.HtmlAttributeEncode(FileTransURL));
        }
    }
}
