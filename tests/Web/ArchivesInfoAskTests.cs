/*
 * Checks the archive page, as served by the shared SiteFixture, against the rows that the fixture
 * puts in the database. xUnit creates that fixture once for all tests in this class. Each test
 * fetches the page by query string and either looks for fixed pieces of HTML or splits the field
 * table into rows and cells with regular expressions. The expected values follow the fixture's
 * data. Archive a1 has every header field, an attachment and advice rights for the signed-in user.
 * a2 to a4 differ mainly in kind and file.
 */
using System.Linq;
using System.Text.RegularExpressions;
using Xunit;

namespace WebTests
{
    public class ArchivesInfoAskTests : IClassFixture<SiteFixture>
    {
        private readonly SiteFixture site;

        public ArchivesInfoAskTests(SiteFixture site)
        {
            this.site = site;
        }

        private static string Part(string page, string pattern)
        {
            // Gives the first group of the first match, or an empty string where the pattern does
            // not match.
            return Regex.Match(page, pattern, RegexOptions.Singleline).Groups[1].Value;
        }

        /// <summary>
        /// The cells of each row of the field table, as class=text.
        /// </summary>
        private static string[][] FieldRows(string page)
        {
            // For a table of two rows, each of six cells, this gives two arrays such as td=Title：,
            // td2=Budget &amp; plan, and so on. Where there is no Table1, Part gives an empty
            // string and the result is an empty array.
            return Regex.Matches(Part(page, "<table id=\"Table1\"[^>]*>(.*?)</table>"), "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline).Cast<Match>()
                .Select(row => Regex.Matches(row.Groups[1].Value, "<td class=\"(\\w+)\">(.*?)</td>").Cast<Match>()
                    .Select(cell => cell.Groups[1].Value + "=" + cell.Groups[2].Value).ToArray())
                .ToArray();
        }

        [Fact]
        public void ArchiveShowsItsHeaderFieldsAttachmentsAndDocument()
        {
            string page = site.Get("?id=a1");
            Assert.Contains("<title>Request for instructions</title>", page);
            Assert.Contains("href=\"../css/zh-CN.css\"", page);
            Assert.Contains("<td class=\"td\">Type：</td><td class=\"td2\">Request</td>", page);
            Assert.Contains("<td class=\"td\">Kind：</td><td class=\"td2\">Request for instructions</td>", page);
            Assert.Contains("<td class=\"td\">Secrecy：</td><td class=\"td2\">Secret</td>", page);
            Assert.Contains("<td class=\"td\">Urgency：</td><td class=\"td2\">Urgent</td>", page);
            Assert.Contains("<td class=\"td2\" colspan=\"3\">Budget &amp; plan</td>", page);
            Assert.Contains("<td class=\"td\">Author：</td><td class=\"td2\">Li Lei</td><td class=\"td\">Department：</td><td class=\"td2\">Office</td>", page);

            // The rows alternate their class, starting with alternate2.
            Assert.Equal(new[] { "class=\"alternate2\"", "class=\"alternate\"" }, Regex.Matches(Part(page, "<table id=\"Table1\"([^>]*>.*?)</table>"), "<tr (class=\"\\w+\")").Cast<Match>().Select(m => m.Groups[1].Value));
            string[][] rows = FieldRows(page);
            // The four IOA_Ask fields fill three label and value pairs per row in SortOrder. The
            // fourth starts a second row, whose last two pairs are empty.
            Assert.Equal(new[] { "td=Title：", "td2=Budget &amp; plan", "td=Number：", "td2=No. 7", "td=Field one：", "td2=first field" }, rows[0]);
            Assert.Equal(new[] { "td=To：", "td2=The director", "td=", "td2=", "td=", "td2=" }, rows[1]);

            Assert.Contains("<ul class=\"attachments\"><li><a href=\"../Resource/plan.xls\">plan.xls</a></li></ul>", page);
            // other.xls is stored for a2, so its absence shows that the list is filtered by
            // message.
            Assert.DoesNotContain("other.xls", page);
            Assert.DoesNotContain("type=\"submit\"", page);
            Assert.Contains("data-document-type=\"Word\"><a class=\"file\" href=\"../Resource/GovFiles/budget.doc\"", page);
            Assert.Contains("<a class=\"download\" href=\"../DalreBex.Web.CustomQuery/FileDownLoad.aspx?FilePath=../Resource/GovFiles/budget.doc\"", page);
            // The advice block is visible because the fixture gave the signed-in user rights on
            // a1.
            Assert.Contains("<div id=\"advice\" class=\"advice\" style=\"\">", page);
            Assert.Contains("isreadonly = \"true\"", page);
        }

        [Fact]
        public void KindAndDocumentTypeFollowTheArchive()
        {
            string page = site.Get("?id=a2");
            Assert.Contains("<td class=\"td2\">Received document</td>", page);
            // The stored kind AcceptAip is expected as Accept, and a4's SendAip as Send. The
            // file's extension is expected to pick the document type: .xls gives Excel and .txt
            // gives Txt.
            Assert.Contains("archivesType = \"Accept\"", page);
            Assert.Contains("data-document-type=\"Excel\"", page);
            page = site.Get("?id=a3");
            Assert.Contains("<td class=\"td2\">Sent document</td>", page);
            Assert.Contains("archivesType = \"Send\"", page);
            Assert.Contains("data-document-type=\"Txt\"", page);
            page = site.Get("?id=a4");
            Assert.Contains("archivesType = \"Send\"", page);
            // An .html file is expected as the read-only HTML type.
            Assert.Contains("data-document-type=\"HTMLReadOnly\"><a class=\"file\" href=\"../Resource/GovFiles/page.html\"", page);
        }

        [Fact]
        public void WhereHidesTheFieldsIsCopySetsReadOnlyAndAdviceNeedsRights()
        {
            string page = site.Get("?id=a2&where=1&isCopy=false");
            Assert.Contains("<table id=\"Table1\" class=\"fields\" style=\"display:none;\">", page);
            Assert.Contains("isreadonly = \"false\"", page);
            // Advice is hidden because a2's rights row names another user.
            Assert.Contains("<div id=\"advice\" class=\"advice\" style=\"display:none\">", page);
            Assert.Contains("<a href=\"../Resource/other.xls\">other.xls</a>", page);
        }

        [Fact]
        public void RequestWithoutIdGivesTheEmptyPage()
        {
            string page = site.Get("");
            Assert.Contains("<title></title>", page);
            Assert.Contains("archivesID = \"\"", page);
            Assert.Empty(FieldRows(page));
            Assert.Contains("<ul class=\"attachments\"></ul>", page);
            Assert.Contains("href=\"../css/zh-CN.css\"", page);
        }
    }
}
