using System;
using System.Data.SqlClient;
using System.IO;

namespace SqlClient.Tests
{
    /// <summary>One temporary folder of database files for the whole test run, and a fresh database in it.</summary>
    internal static class SqlFolder
    {
        static readonly string Folder = Init();

        static string Init()
        {
            var folder = Path.Combine(Path.GetTempPath(), "sqlclient-tests-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            Environment.SetEnvironmentVariable("WELSANEX_SQL_FOLDER", folder);
            return folder;
        }

        public const string Server = "server=localhost;uid=sa;pwd=x";

        /// <summary>Creates a new database through master, as the script runner does, and returns its connection string.</summary>
        public static string NewDatabase(string schema = null)
        {
            _ = Folder;
            var name = "Test" + Guid.NewGuid().ToString("N").Substring(0, 8);
            using (var master = new SqlConnection(Server))
            {
                master.Open();
                new SqlCommand("CREATE DATABASE [" + name + "]", master).ExecuteNonQuery();
            }
            var cs = Server + ";database=" + name;
            if (schema != null) Execute(cs, schema);
            return cs;
        }

        public static int Execute(string cs, string sql)
        {
            using var c = new SqlConnection(cs);
            c.Open();
            return new SqlCommand(sql, c).ExecuteNonQuery();
        }

        public static object Scalar(string cs, string sql)
        {
            using var c = new SqlConnection(cs);
            c.Open();
            return new SqlCommand(sql, c).ExecuteScalar();
        }
    }
}
