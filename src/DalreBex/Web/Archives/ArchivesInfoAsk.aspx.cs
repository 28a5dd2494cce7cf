/*
 * Shows a read-only view of one archive record, chosen by the "id" query value, whose labelled
 * fields are listed by the field settings under "IOA_Ask". Page_Load picks a stylesheet from the
 * session culture, then runs ReadLocal, GetList and InitPage in that order. ReadLocal loads
 * localized labels. GetList copies the record's columns into fields. InitPage builds Table1 from
 * the field settings, reading each value through getFieldValue. After that the page sets up the
 * attachment control with no edit buttons, points the document viewer at the stored file, and sets
 * visibility flags from query values and the user's advice rights.
 */
using DalreBex.Base;
using System;
using System.Globalization;
using System.Reflection;

namespace DalreBex.Web.Archives
{
    public partial class ArchivesInfoAskSM : DalreBex.Base.Page
    {
        /// <summary>
        /// Page_Load sets this to "display:none" when the current user lacks advice rights on the
        /// record, and to empty when the user has them; it is left unchanged when the record has no
        /// file name.
        /// </summary>
        public string displayStyle = string.Empty;
        /// <summary>
        /// Page_Load replaces this with the session culture's name plus ".css", so a culture named
        /// "en-US" gives "en-US.css".
        /// </summary>
        public string htc = "zh-cn.css";
        /// <summary>
        /// Overwritten with the raw "isCopy" query value when one is given, but only on the path
        /// where a file name was loaded.
        /// </summary>
        protected string isreadonly = "true";

        protected string strArchID;

        protected string strbtnPrintContent;

        protected string strBtnPrintPaper;
        protected string strDate;
        protected string strExigenceName;
        /// <summary>
        /// Stays null when GetList finds no row, and Page_Load then skips all the viewer setup; a
        /// database null in the column becomes an empty string instead.
        /// </summary>
        private string strFileName;
        protected string strglbbtnFF;
        protected string strglbbtnFFInfo;
        protected string strglbBtnUpBH;
        protected string strglbExigence;
        protected string strglbGovType;
        protected string strglbmsgAlertExistNo;
        protected string strglbmsgAlertNo;
        protected string strglbmsgAlertSuccess;
        protected string strglbPageTitle;
        protected string strglbSecret;
        protected string strglbTitle;
        protected string strglbType;
        protected string strglbUserDeptName;
        protected string strglbUserName;
        protected string strglbZh;
        protected string strGovType;
        protected string strNo;
        protected string strSecretName;
        protected string strTitle;
        protected string strToLeader;
        protected string strType;
        protected string strUserDeptName;
        protected string strUserName;
        protected string strZh;
        protected string strInsertAdvice = string.Empty;
        protected string strEditAdvice = string.Empty;
        protected string strbtnPrintAdvice = string.Empty;
        public string strFuJian = "";

        //全局变量
        private string field0;
        /// <summary>
        /// field0 to field9 hold the record's Field0 to Field9 columns; getFieldValue exposes them
        /// under the codes "askfield0" to "askfield9".
        /// </summary>
        private string field1;
        private string field2;
        private string field3;
        private string field4;
        private string field5;
        private string field6;
        private string field7;
        private string field8;
        private string field9;
        protected TalraLix.SelleRix SelleRix1;
        /// <summary>
        /// ReadLocal fills this and strSend and strAsk with localized labels; GetList uses them in
        /// place of the record's raw type code.
        /// </summary>
        private string strAccept;
        private string strAsk;
        private string strSend;
        /// <summary>
        /// Holds the raw type code with the "Aip" suffix removed for the three known variants, so
        /// "SendAip" becomes "Send"; any other code is kept unchanged.
        /// </summary>
        protected string strTypeEngName = string.Empty;
        protected System.Web.UI.HtmlControls.HtmlTable Table1;
        protected System.Web.UI.HtmlControls.HtmlTable Table2;
        protected DalreBex.UserControl.UploadFile UploadFile1;

        #region 表头

        /// <summary>
        /// Adds a full-width colon to a field label, so "Title" becomes "Title：".
        /// </summary>
        private string AddSignal(string str)
        {
            return str + "：";
        }

        /// <summary>
        /// Compares the code in lower case, so "AskTitle" matches "asktitle". Unknown codes give an
        /// empty string. Known codes give null when GetList found no row. Only the title, leader,
        /// "askz", field0 to field9 and file name are reachable here.
        /// </summary>
        private string getFieldValue(string strFieldCode)
        {
            switch (strFieldCode.ToLower())
            {
                case "asktitle":
                    return strTitle;

                case "asktoleader":
                    return strToLeader;

                case "askz":
                    return strZh;

                case "askfield0":
                    return field0;

                case "askfield1":
                    return field1;

                case "askfield2":
                    return field2;

                case "askfield3":
                    return field3;

                case "askfield4":
                    return field4;

                case "askfield5":
                    return field5;

                case "askfield6":
                    return field6;

                case "askfield7":
                    return field7;

                case "askfield8":
                    return field8;

                case "askfield9":
                    return field9;

                case "filename":
                    return strFileName;

                default:
                    return "";
            }
        }

        /// <summary>
        /// Registers the Load handler before the base class runs its own init.
        /// </summary>
        protected override void OnInit(EventArgs e)
        {
            InitializeComponent();
            base.OnInit(e);
        }

        /// <summary>
        /// Reads only the first row returned for strArchID; when there are no rows, every field
        /// keeps its earlier value.
        /// </summary>
        private void GetList()
        {
            System.Data.DataTable dt = DalreBex.Archives.ArchivesDoc.getArchivesInfo(this.strArchID);
            if (dt.Rows.Count > 0)
            {
                strType = dt.Rows[0]["TypeName"].ToString();
                strGovType = dt.Rows[0]["ArchivesType"].ToString();
                // The raw code is saved here before the switch below overwrites strGovType with a
                // display label.
                this.strTypeEngName = strGovType;
                strUserName = dt.Rows[0]["UserName"].ToString();
                strUserDeptName = dt.Rows[0]["DeptName"].ToString();
                strSecretName = dt.Rows[0]["SecretName"].ToString();
                strExigenceName = dt.Rows[0]["ExigenceName"].ToString();
                strTitle = dt.Rows[0]["ArchivesTitle"].ToString();
                strZh = dt.Rows[0]["ArchivesWH"].ToString();
                strNo = dt.Rows[0]["ArchivesBH"].ToString();
                strDate = dt.Rows[0]["SubDate"].ToString();
                strFileName = dt.Rows[0]["FileName"].ToString();
                strToLeader = dt.Rows[0]["ArchivesZsdw"].ToString();
                field1 = dt.Rows[0]["Field1"].ToString();
                field2 = dt.Rows[0]["Field2"].ToString();
                field3 = dt.Rows[0]["Field3"].ToString();
                field4 = dt.Rows[0]["Field4"].ToString();
                field5 = dt.Rows[0]["Field5"].ToString();
                field6 = dt.Rows[0]["Field6"].ToString();
                field7 = dt.Rows[0]["Field7"].ToString();
                field8 = dt.Rows[0]["Field8"].ToString();
                field9 = dt.Rows[0]["Field9"].ToString();
                field0 = dt.Rows[0]["Field0"].ToString();

                // Maps the stored type code to a localized label, so "AskAip" shows the same label
                // as "Ask". An unknown code is left as the raw text.
                switch (strGovType)
                {
                    case "Accept":
                        strGovType = strAccept;
                        break;

                    case "Send":
                        strGovType = strSend;
                        break;

                    case "Ask":
                        strGovType = strAsk;
                        break;

                    case "AcceptAip":
                        strGovType = strAccept;
                        this.strTypeEngName = "Accept";
                        break;

                    case "SendAip":
                        strGovType = strSend;
                        this.strTypeEngName = "Send";
                        break;

                    case "AskAip":
                        strGovType = strAsk;
                        this.strTypeEngName = "Ask";
                        break;

                    default:
                        break;
                }
            }

            if (dt != null)
            {
                dt.Dispose();
            }
        }

        #endregion 表头

        #region Web 窗体设计器生成的代码

        private void InitializeComponent()
        {
            this.Load += new System.EventHandler(this.Page_Load);
        }

        /// <summary>
        /// Lays out the configured fields three to a row, each as a label cell followed by a value
        /// cell. It adds rows to Table1 as it goes.
        /// </summary>
        private void InitPage()
        {
            System.Data.DataTable dt = DalreBex.Accept.Accept.getShowField("IOA_Ask");
            System.Web.UI.HtmlControls.HtmlTableRow row = null;

            for (int i = 0; i < dt.Rows.Count; i++)
            {
                if (row == null)
                {
                    row = new System.Web.UI.HtmlControls.HtmlTableRow();
                    // The row's class depends on the index of the field that opens the row. Rows
                    // start at i = 0, 3, 6, so they get alternate2, alternate, alternate2 in turn.
                    if (i % 2 == 0)
                    {
                        row.Attributes.Add("class", "alternate2");
                    }
                    else
                    {
                        row.Attributes.Add("class", "alternate");
                    }
                }
                else
                {
                    // A row that already holds six cells, which is three fields, is closed and a
                    // new one is started.
                    if (row.Cells.Count > 4)
                    {
                        row = new System.Web.UI.HtmlControls.HtmlTableRow();
                        if (i % 2 == 0)
                        {
                            row.Attributes.Add("class", "alternate2");
                        }
                        else
                        {
                            row.Attributes.Add("class", "alternate");
                        }
                    }
                }

                System.Web.UI.HtmlControls.HtmlTableCell cellTitle = new System.Web.UI.HtmlControls.HtmlTableCell();
                string strFieldName = dt.Rows[i]["FieldName"].ToString();
                cellTitle.Controls.Add(new System.Web.UI.LiteralControl(AddSignal(strFieldName)));
                cellTitle.Attributes.Add("class", "td");
                row.Attributes.Add("style", "word-break:break-all;word-wrap:break-word");
                row.Cells.Add(cellTitle);

                string strFieldCode = dt.Rows[i]["FieldCode"].ToString();
                System.Web.UI.HtmlControls.HtmlTableCell cellText = new System.Web.UI.HtmlControls.HtmlTableCell();
                // InnerText sets the value as text rather than markup.
                cellText.InnerText = getFieldValue(strFieldCode);
                cellText.Attributes.Add("class", "td2");
                row.Cells.Add(cellText);

                // Fills the last row to six cells with empty cells, alternating the "td" and "td2"
                // classes. If four fields are configured, the last row holds two cells and gets
                // four empty ones: td, td2, td, td2.
                if (i + 1 == dt.Rows.Count && row.Cells.Count < 5)
                {
                    int celCount = row.Cells.Count;
                    for (int j = 0; j < 6 - celCount; j++)
                    {
                        System.Web.UI.HtmlControls.HtmlTableCell cell = new System.Web.UI.HtmlControls.HtmlTableCell();
                        if (j % 2 == 0)
                        {
                            cell.Attributes.Add("class", "td");
                        }
                        else
                        {
                            cell.Attributes.Add("class", "td2");
                        }
                        row.Cells.Add(cell);
                    }
                }

                Table1.Rows.Add(row);
            }

            if (dt != null)
            {
                dt.Dispose();
            }
        }

        #endregion Web 窗体设计器生成的代码

        /// <summary>
        /// Casts the session "culture" value directly, so the culture must be set in session before
        /// this page loads.
        /// </summary>
        private void Page_Load(object sender, System.EventArgs e)
        {
            // 在此处放置用户代码以初始化页面
            System.Globalization.CultureInfo cl = (System.Globalization.CultureInfo)this.Session["culture"];
            this.htc = cl.Name + ".css";
            // With no "id", only the stylesheet is set; the table stays empty and the viewer and
            // upload control are left unconfigured.
            if (Request["id"] == null)
            {
                return;
            }
            this.strArchID = Request["id"].ToString();
            // ReadLocal must run first, because GetList swaps in the localized type labels it
            // loads.
            ReadLocal();
            GetList();

            InitPage();

            // The attachment list is tied to this record's id under the "ArchivesSlave" module.
            // The add, delete, edit and look buttons are hidden, so the page offers no file
            // actions through them.
            UploadFile1.ModuleID = "ArchivesSlave";
            UploadFile1.ModuleMessageID = strArchID;
            UploadFile1.ReferenceFilePath = "../Control/";
            UploadFile1.ButtonAdd.Visible = false;
            UploadFile1.ButtonDel.Visible = false;
            UploadFile1.ButtonEditor.Visible = false;
            UploadFile1.ButtonLook.Visible = false;

            //按文件扩展名设置文档类型
            if (strFileName != null)
            {
                // Takes the text after the last dot. A name with no dot gives LastIndexOf -1, plus
                // one is 0, so the whole name is used. "report.DOC" gives "DOC", which the
                // lower-case match maps to Word.
                string strext = strFileName.Substring(strFileName.LastIndexOf(".") + 1);
                switch (strext.ToLower())
                {
                    case "doc":
                        SelleRix1.InitializationType = TalraLix.SelleRix.DocumentType.Word;
                        break;

                    case "xls":
                        SelleRix1.InitializationType = TalraLix.SelleRix.DocumentType.Excel;
                        break;

                    case "html":
                        SelleRix1.InitializationType = TalraLix.SelleRix.DocumentType.HTMLReadOnly;
                        break;

                    case "txt":
                        SelleRix1.InitializationType = TalraLix.SelleRix.DocumentType.Txt;
                        break;

                    // Other extensions, such as "docx", leave the viewer's InitializationType as
                    // it was.
                    default:

                        break;
                }

                // Both the direct URL and the download-page URL are built from the stored file
                // name under the same GovFiles folder.
                SelleRix1.FileURL = "../Resource/GovFiles/" + strFileName;
                SelleRix1.FileTransURL = "../DalreBex.Web.CustomQuery/FileDownLoad.aspx?FilePath=../Resource/GovFiles/" + strFileName;

                // Any value for "where", even an empty one, hides the field table.
                if (Request["where"] != null)
                {
                    Table1.Style.Add("display", "none");
                }

                if (Request.QueryString["isCopy"] != null)
                {
                    this.isreadonly = Request.QueryString["isCopy"];
                }

                // The rights check is made for the "IOA_Ask" kind with the session's UserCode,
                // which must be present in session.
                if (!DalreBex.Archives.ArchivesAdvice.HasAdviceRights("IOA_Ask", this.strArchID, this.Session["UserCode"].ToString()))
                {
                    this.displayStyle = "display:none";
                }

                else
                {
                    this.displayStyle = "";
                }
            }
        }

        #region 多语言

        private void ReadLocal()
        {
            DalreBex.Globalization.Localization l = new DalreBex.Globalization.Localization();
            l.LocalResource = "DalreBex.Web.Archives.Globalization.ArchivesDoc";
            l.ExcutingAssembly = System.Reflection.Assembly.GetExecutingAssembly();
            strglbPageTitle = l.LocalResourceManager.GetString("PageAskShow");
            strglbType = l.LocalResourceManager.GetString("selType1");
            strglbGovType = l.LocalResourceManager.GetString("txtArchGovType");
            strglbSecret = l.LocalResourceManager.GetString("selSecret1");
            strglbExigence = l.LocalResourceManager.GetString("selExigence");
            strglbTitle = l.LocalResourceManager.GetString("txtTitle");
            strglbUserName = l.LocalResourceManager.GetString("txtArchUser");
            strglbUserDeptName = l.LocalResourceManager.GetString("txtArchDept");
            strAccept = l.LocalResourceManager.GetString("Accept");
            strSend = l.LocalResourceManager.GetString("Send");
            strAsk = l.LocalResourceManager.GetString("Ask");
            strBtnPrintPaper = l.LocalResourceManager.GetString("btnPrintPaper");
            strglbbtnFF = l.LocalResourceManager.GetString("btnFF");
            strglbbtnFFInfo = l.LocalResourceManager.GetString("btnFFInfo");
            strglbBtnUpBH = l.LocalResourceManager.GetString("btnUpBh");
            strglbmsgAlertNo = l.LocalResourceManager.GetString("msgAlertNo");
            strglbmsgAlertExistNo = l.LocalResourceManager.GetString("msgAlertExistNo");
            strglbmsgAlertSuccess = l.LocalResourceManager.GetString("strUpdateSuccess");
            strFuJian = l.LocalResourceManager.GetString("strFuJian");
            strbtnPrintContent = l.LocalResourceManager.GetString("strbtnPrintContent");
            strInsertAdvice = l.LocalResourceManager.GetString("strInsertAdvice");
            strEditAdvice = l.LocalResourceManager.GetString("strEditAdvice");
            strbtnPrintAdvice = l.LocalResourceManager.GetString("strPrintAdvice");
        }

        #endregion 多语言
    }
}
