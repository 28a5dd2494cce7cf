/*
 * Lists the attachments stored for one module and message as links, then renders its four buttons
 * after the list. CreateChildControls builds the buttons once. The ButtonAdd to ButtonLook
 * accessors reach them by position, so the order of the texts there and the indexes in the
 * accessors must stay in step.
 */
using System.Data;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace DalreBex.UserControl
{
    /// <summary>
    /// The attachment control: it lists the attachments stored for ModuleID and ModuleMessageID, with
    /// its four buttons.
    /// </summary>
    public class UploadFile : CompositeControl
    {
        public string ModuleID { get; set; }

        public string ModuleMessageID { get; set; }

        /// <summary>
        /// The path from the page to the folder of the project's controls.
        /// </summary>
        public string ReferenceFilePath { get; set; }

        /// <summary>
        /// EnsureChildControls builds the four buttons first where they do not exist yet, so index
        /// 0 is always filled when it is read.
        /// </summary>
        public Button ButtonAdd { get { EnsureChildControls(); return (Button)Controls[0]; } }

        public Button ButtonDel { get { EnsureChildControls(); return (Button)Controls[1]; } }

        public Button ButtonEditor { get { EnsureChildControls(); return (Button)Controls[2]; } }

        public Button ButtonLook { get { EnsureChildControls(); return (Button)Controls[3]; } }

        protected override void CreateChildControls()
        {
            foreach (string text in new[] { "Add", "Delete", "Edit", "View" })
            {
                Controls.Add(new Button { Text = text });
            }
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            // No matching rows give an empty list, written as <ul class="attachments"></ul>.
            DataTable files = Data.Database.Query(
                "SELECT FileName, FilePath FROM Attachment WHERE ModuleID = @module AND ModuleMessageID = @message ORDER BY FileName",
                "@module", ModuleID, "@message", ModuleMessageID);
            writer.Write("<ul class=\"attachments\">");
            foreach (DataRow file in files.Rows)
            {
                // FilePath is encoded for an attribute and FileName for text, so an '&' in either
                // is written as &amp;.
                writer.Write("<li><a href=\"{0}\">{1}</a></li>", HttpUtility.HtmlAttributeEncode(file["FilePath"].ToString()), HttpUtility.HtmlEncode(file["FileName"].ToString()));
            }
            writer.Write("</ul>");
            // The child buttons are written here, after the list.
            base.RenderContents(writer);
        }
    }
}
