using System;
using System.IO;
using System.Linq;
using System.Data.SqlClient;
using System.Data.SqlClient.TSql;
using Microsoft.Data.Sqlite;
using Xunit;

namespace SqlClient.Tests
{
    public class ScratchSyntax
    {
        [Fact]
        public void Check()
        {
            var path = Environment.GetEnvironmentVariable("H9A_STMTS");
            if (path == null) return;
            using var c = new SqliteConnection("Data Source=:memory:");
            SqlServerFunctions.Register(c, Path.GetTempPath());
            c.Open();
            using var w = new StreamWriter("/tmp/h9a_out.txt");
            foreach (var line in File.ReadAllLines(path))
            {
                string sql = "";
                try
                {
                    foreach (var st in TSqlBatch.Parse(line))
                    {
                        if (st is IfStatement) continue;
                        sql = TSqlRewriter.Rewrite(st.Tokens);
                        using var cmd = c.CreateCommand();
                        cmd.CommandText = "EXPLAIN " + sql;
                        try { cmd.ExecuteNonQuery(); }
                        catch (SqliteException ex) when (ex.Message.Contains("no such table") || ex.Message.Contains("no such column") || ex.Message.Contains("Must add values")) { }
                        catch (SqliteException ex) { w.WriteLine(ex.Message.Replace("\n", " ") + "\t" + line + "\t=> " + sql.Replace("\n", " ")); }
                    }
                }
                catch (Exception ex) { w.WriteLine("CRASH " + ex.GetType().Name + " " + ex.Message + "\t" + line); }
            }
        }
    }
}
