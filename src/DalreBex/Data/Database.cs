using System.Configuration;
using System.Data;
using Mono.Data.Sqlite;

namespace DalreBex.Data
{
    /// <summary>
    /// The site's database: the SQLite file that the connection string "DalreBex" in Web.config names.
    /// </summary>
    internal static class Database
    {
        /// <summary>
        /// The rows that sql selects; parameters are given as name, value, name, value...
        /// </summary>
        public static DataTable Query(string sql, params object[] parameters)
        {
            using (var connection = new SqliteConnection(ConfigurationManager.ConnectionStrings["DalreBex"].ConnectionString))
            using (var command = new SqliteCommand(sql, connection))
            {
                for (int i = 0; i < parameters.Length; i += 2)
                {
                    command.Parameters.AddWithValue((string)parameters[i], parameters[i + 1]);
                }
                connection.Open();
                var table = new DataTable();
                using (var reader = command.ExecuteReader())
                {
                    table.Load(reader);
                }
                return table;
            }
        }
    }
}
