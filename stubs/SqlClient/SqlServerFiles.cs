// Stands in for the SQL Server instance's set of databases: each database is the SQLite file
// <name>.db in one folder (WELSANEX_SQL_FOLDER, else Welsanex/SqlServer under the user's local
// application data). "master" is a file too; a database exists when its file does.
using System.IO;
using System.Linq;

namespace System.Data.SqlClient
{
    internal static class SqlServerFiles
    {
        public const string FolderVariable = "WELSANEX_SQL_FOLDER";

        public static string Folder
        {
            get
            {
                var folder = Environment.GetEnvironmentVariable(FolderVariable);
                if (string.IsNullOrWhiteSpace(folder))
                    folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData, Environment.SpecialFolderOption.Create), "Welsanex", "SqlServer");
                Directory.CreateDirectory(folder);
                return folder;
            }
        }

        /// <summary>The file of a database; names compare without regard to case, as SQL Server's do.</summary>
        public static string PathOf(string folder, string database)
        {
            var name = string.IsNullOrWhiteSpace(database) ? "master" : database.Trim().Trim('[', ']');
            return Names(folder).FirstOrDefault(n => n.Equals(name, StringComparison.OrdinalIgnoreCase)) is string found
                ? Path.Combine(folder, found + ".db") : Path.Combine(folder, name + ".db");
        }

        public static bool IsMaster(string database) => string.IsNullOrWhiteSpace(database) || database.Trim().Trim('[', ']').Equals("master", StringComparison.OrdinalIgnoreCase);

        public static string[] Names(string folder) => Directory.GetFiles(folder, "*.db").Where(f => f.EndsWith(".db")).Select(Path.GetFileNameWithoutExtension).OrderBy(n => n).ToArray();
    }
}
