/*
 * Starts a private copy of the web site for the tests and fills its database with known rows. The
 * constructor copies the site into a fresh temporary folder, reads the signed-in user from the
 * copied Web.config, and starts the serve script on two free ports. It waits for the page to
 * answer and only then inserts the test rows. Get is how tests fetch the page, and Dispose stops
 * the server and removes the folder.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Threading;
using System.Xml.Linq;
using Mono.Data.Sqlite;

namespace WebTests
{
    /// <summary>
    /// A copy of the site, served by src/DalreBex/serve.sh (fastcgi-mono-server4 behind nginx) on a
    /// database of its own, made from the site's schema, that the tests fill.
    /// </summary>
    public sealed class SiteFixture : IDisposable
    {
        /// <summary>
        /// A new Guid per fixture keeps overlapping runs from sharing a folder.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "dalrebex-tests-" + Guid.NewGuid().ToString("N"));
        private readonly Process server;
        public readonly string SignedInUser;
        public readonly string Url;

        public SiteFixture()
        {
            // The repository root is taken as five folders above the folder of the test assembly,
            // so moving the test output breaks this path.
            string repository = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(typeof(SiteFixture).Assembly.Location), "../../../../.."));
            string site = Path.Combine(repository, "src/DalreBex/Web");
            string copy = Path.Combine(folder, "site");
            // Files ending in .db are skipped, so the copy does not carry the site's own database
            // file.
            foreach (string file in Directory.GetFiles(site, "*", SearchOption.AllDirectories).Where(f => !f.EndsWith(".db")))
            {
                string target = Path.Combine(copy, file.Substring(site.Length + 1));
                Directory.CreateDirectory(Path.GetDirectoryName(target));
                File.Copy(file, target);
            }
            // Fill grants advice rights to this user, the one each new session is signed in as, so
            // that a1's advice block shows.
            SignedInUser = XDocument.Load(Path.Combine(copy, "Web.config")).Descendants("add")
                .First(a => (string)a.Attribute("key") == "SignInUserCode").Attribute("value").Value;

            int port = FreePort(), fastcgiPort = FreePort();
            // The script takes the site folder and both ports from these variables.
            var start = new ProcessStartInfo("bash", Path.Combine(repository, "src/DalreBex/serve.sh")) { UseShellExecute = false };
            start.EnvironmentVariables["SITE"] = copy;
            start.EnvironmentVariables["PORT"] = port.ToString();
            start.EnvironmentVariables["FASTCGI_PORT"] = fastcgiPort.ToString();
            start.EnvironmentVariables["NO_BUILD"] = "1";
            server = Process.Start(start);
            Url = "http://127.0.0.1:" + port + "/Archives/ArchivesInfoAsk.aspx";

            // Waits up to 600 tries of 100 ms, about a minute. If the server never answers, it
            // goes on without an error.
            Until(() => Get("") != null);
            Fill("Data Source=" + Path.Combine(copy, "App_Data/dalrebex.db") + ";Version=3");
        }

        private void Fill(string connectionString)
        {
            using (var connection = new SqliteConnection(connectionString))
            {
                connection.Open();
                // a1 sets every header field. a2 to a4 set only kind, title and file, giving one
                // archive per kind and file extension.
                Execute(connection, "INSERT INTO Archives (ArchivesID, ArchivesType, TypeName, UserName, DeptName, SecretName, ExigenceName, ArchivesTitle, ArchivesWH, ArchivesBH, SubDate, FileName, ArchivesZsdw, Field1) " +
                    "VALUES (@id, @kind, 'Request', 'Li Lei', 'Office', 'Secret', 'Urgent', @title, 'No. 7', 'B-12', '2026-12-01', @file, 'The director', 'first field')",
                    "@id", "a1", "@kind", "Ask", "@title", "Budget & plan", "@file", "budget.doc");
                Execute(connection, "INSERT INTO Archives (ArchivesID, ArchivesType, ArchivesTitle, FileName) VALUES (@id, @kind, @title, @file)",
                    "@id", "a2", "@kind", "AcceptAip", "@title", "Sheet", "@file", "sheet.xls");
                Execute(connection, "INSERT INTO Archives (ArchivesID, ArchivesType, ArchivesTitle, FileName) VALUES (@id, @kind, @title, @file)",
                    "@id", "a3", "@kind", "Send", "@title", "Notes", "@file", "notes.txt");
                Execute(connection, "INSERT INTO Archives (ArchivesID, ArchivesType, ArchivesTitle, FileName) VALUES (@id, @kind, @title, @file)",
                    "@id", "a4", "@kind", "SendAip", "@title", "Page", "@file", "page.html");
                // SortOrder is the position in this array, 0 to 3, which fixes the order the page
                // lists them in.
                string[,] fields = { { "Title", "AskTitle" }, { "Number", "AskZ" }, { "Field one", "AskField1" }, { "To", "AskToLeader" } };
                for (int i = 0; i < fields.GetLength(0); i++)
                {
                    Execute(connection, "INSERT INTO ShowField (FieldSet, FieldName, FieldCode, SortOrder) VALUES ('IOA_Ask', @name, @code, @order)",
                        "@name", fields[i, 0], "@code", fields[i, 1], "@order", i.ToString());
                }
                // A field under another set, which must not show on a1's page.
                Execute(connection, "INSERT INTO ShowField (FieldSet, FieldName, FieldCode, SortOrder) VALUES ('IOA_Send', 'Other', 'AskTitle', 0)");
                Execute(connection, "INSERT INTO Attachment (ModuleID, ModuleMessageID, FileName, FilePath) VALUES ('ArchivesSlave', @id, 'plan.xls', '../Resource/plan.xls')", "@id", "a1");
                Execute(connection, "INSERT INTO Attachment (ModuleID, ModuleMessageID, FileName, FilePath) VALUES ('ArchivesSlave', @id, 'other.xls', '../Resource/other.xls')", "@id", "a2");
                // Rights on a1 go to the signed-in user and rights on a2 to another user, so only
                // a1's advice block is visible.
                Execute(connection, "INSERT INTO AdviceRights (FieldSet, ArchivesID, UserCode) VALUES ('IOA_Ask', @id, @user)", "@id", "a1", "@user", SignedInUser);
                Execute(connection, "INSERT INTO AdviceRights (FieldSet, ArchivesID, UserCode) VALUES ('IOA_Ask', @id, @user)", "@id", "a2", "@user", "someone else");
            }
        }

        private static void Execute(SqliteConnection connection, string sql, params string[] parameters)
        {
            using (var command = new SqliteCommand(sql, connection))
            {
                // Parameters come in name, value pairs, and every value here is a string.
                for (int i = 0; i < parameters.Length; i += 2)
                {
                    command.Parameters.AddWithValue(parameters[i], parameters[i + 1]);
                }
                command.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// The page for the query, or null where the server does not answer (yet).
        /// </summary>
        public string Get(string query)
        {
            try
            {
                using (var client = new WebClient { Encoding = System.Text.Encoding.UTF8, Proxy = null })
                {
                    return client.DownloadString(Url + query);
                }
            }
            catch (WebException)
            {
                // WebClient throws WebException on an error status as well as on a failed
                // connection, so a page that fails also gives null.
                return null;
            }
        }

        private static void Until(Func<bool> condition)
        {
            for (int i = 0; i < 600 && !condition(); i++)
            {
                Thread.Sleep(100);
            }
        }

        private static int FreePort()
        {
            // Port 0 lets the system choose a free loopback port. The listener is stopped right
            // away so that the server can bind it.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        [DllImport("libc")]
        private static extern int kill(int pid, int signal);

        public void Dispose()
        {
            // Signal 15 is SIGTERM. After waiting up to ten seconds, the folder is deleted whether
            // or not the process has exited.
            kill(server.Id, 15);
            server.WaitForExit(10000);
            Directory.Delete(folder, true);
        }
    }
}
