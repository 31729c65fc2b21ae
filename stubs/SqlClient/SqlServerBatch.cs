// Stands in for SQL Server running a T-SQL batch: walks the batch's statements (TSqlBatch), does
// itself what SQLite has no statement for (CREATE/DROP DATABASE, USE, IF, sp_rename, DBCC, SET,
// table options that SQLite can't alter, BIT columns' 0 or 1), and rewrites the rest for SQLite (TSqlRewriter).
// Statements up to the last IF or database change run at once; the remainder is returned for the
// command to run as a reader, scalar or non-query.
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Data.SqlClient.TSql;
using Microsoft.Data.Sqlite;
using static System.Data.SqlClient.TSql.TokenEdit;

namespace System.Data.SqlClient
{
    internal sealed class SqlServerBatch
    {
        readonly SqlCommand _command;
        readonly List<string> _pending = new List<string>();
        int _affected = -1;

        SqlServerBatch(SqlCommand command) { _command = command; }

        /// <summary>Runs what must run first and returns the SQLite text left to run (or null) and the rows affected so far.</summary>
        public static (string Sql, int Affected) Prepare(SqlCommand command)
        {
            var batch = new SqlServerBatch(command);
            var text = command.CommandType == CommandType.StoredProcedure ? "EXEC " + command.CommandText : command.CommandText ?? "";
            batch.Walk(TSqlBatch.Parse(text));
            var sql = batch._pending.Count == 0 ? null : string.Join(";\n", batch._pending);
            if (sql != null) SqlServerCatalog.Ensure(command.Connection, sql);
            return (sql, batch._affected);
        }

        void Walk(List<Statement> statements)
        {
            foreach (var st in statements)
            {
                if (st is IfStatement ifStatement)
                {
                    Flush();
                    var condition = TSqlRewriter.Rewrite(ifStatement.Condition);
                    SqlServerCatalog.Ensure(_command.Connection, condition);
                    using var cmd = _command.CreateInner("SELECT CASE WHEN " + condition + " THEN 1 ELSE 0 END");
                    Walk(Convert.ToInt64(Run(cmd, c => c.ExecuteScalar())) == 1 ? ifStatement.Then : ifStatement.Else);
                }
                else Translate(st);
            }
        }

        void Translate(Statement st)
        {
            var t = TSqlRewriter.Unqualified(st.Tokens);
            var words = t.Where(x => !x.IsBlank).ToList();
            string first = st.FirstWord, second = words.Count > 1 ? words[1].Name.ToUpperInvariant() : "";
            switch (first)
            {
                case "SET": // SET NOCOUNT / ANSI_NULLS / QUOTED_IDENTIFIER / IDENTITY_INSERT ... are session options
                    if (words.Count > 1 && words[1].Kind == TokenKind.Parameter) throw Unsupported(st);
                    return;
                case "PRINT":
                    return;
                case "USE":
                    Flush();
                    _command.Connection.ChangeDatabase(words[1].Name);
                    return;
                case "DECLARE":
                    throw Unsupported(st);
                case "DBCC":
                    var flag = words.FirstOrDefault(x => x.Kind == TokenKind.Number)?.Text ?? "0";
                    if (second == "TRACESTATUS") _pending.Add("SELECT " + flag + " AS TraceFlag, 1 AS Status, 1 AS Global, 0 AS Session");
                    return;
                case "EXEC": case "EXECUTE": case "SP_RENAME":
                    Execute(first == "SP_RENAME" ? words : words.Skip(1).ToList(), st);
                    return;
                case "TRUNCATE":
                    var table = words.Last().Name;
                    _pending.Add("DELETE FROM [" + table + "]");
                    _pending.Add("DELETE FROM sqlite_sequence WHERE name = '" + table.Replace("'", "''") + "'");
                    return;
                case "BEGIN": case "COMMIT": case "ROLLBACK":
                    _pending.Add(first + " TRANSACTION");
                    return;
            }
            if (second == "DATABASE" && (first == "CREATE" || first == "DROP" || first == "ALTER"))
            {
                Flush();
                var name = words[2].Name;
                var path = SqlServerFiles.PathOf(_command.Connection.Folder, name);
                if (first == "CREATE")
                {
                    if (File.Exists(path)) throw new SqlException(1801, "Database '" + name + "' already exists. Choose a different database name.");
                    using var created = new SqliteConnection("Data Source=" + path);
                    created.Open();
                    SqlServerCatalog.InitializeFile(created);
                }
                else if (first == "DROP")
                {
                    if (!File.Exists(path)) throw new SqlException(3701, "Cannot drop the database '" + name + "', because it does not exist or you do not have permission.");
                    SqliteConnection.ClearAllPools();
                    foreach (var suffix in new[] { "", "-wal", "-shm" }) File.Delete(path + suffix);
                }
                return;
            }
            if (first == "CREATE" && (second == "PROCEDURE" || second == "PROC" || second == "FUNCTION" || second == "TRIGGER"))
                throw Unsupported(st);
            if (first == "ALTER" && second == "TABLE")
            {
                AlterTable(t, words);
                return;
            }
            var sql = TSqlRewriter.Rewrite(t);
            if (sql.Contains("sysdatabases")) { Flush(); SqlServerCatalog.Ensure(_command.Connection, sql); SqlServerCatalog.RefreshDatabases(_command.Connection); }
            _pending.Add(sql);
            if (first == "CREATE" && second == "TABLE")
                foreach (var (start, end) in Args(t, t.FindIndex(x => x.IsSymbol("("))))
                    _pending.AddRange(BitTriggers(words[2].Name, t.GetRange(start, end - start)));
        }

        /// <summary>SQL Server keeps any non-zero value of a BIT column as 1 (the text 'FALSE' as 0);
        /// SQLite keeps what it is given, so triggers put that right after each insert or update of the column.</summary>
        static IEnumerable<string> BitTriggers(string table, List<Token> def)
        {
            var words = def.Where(x => !x.IsBlank).ToList();
            if (words.Count < 2 || !words[1].Name.Equals("bit", StringComparison.OrdinalIgnoreCase)) yield break;
            string column = "[" + words[0].Name + "]", name = "[" + table + "_" + words[0].Name + "_bit_";
            string body = " ON [" + table + "] WHEN NEW." + column + " NOT IN (0, 1) BEGIN UPDATE [" + table + "] SET " + column
                + " = CASE WHEN upper(" + column + ") = 'FALSE' THEN 0 ELSE 1 END WHERE rowid = NEW.rowid; END";
            yield return "CREATE TRIGGER " + name + "insert] AFTER INSERT" + body;
            yield return "CREATE TRIGGER " + name + "update] AFTER UPDATE OF " + column + body;
        }

        /// <summary>ADD columns (one ALTER each), DROP COLUMN; constraints, defaults and column type
        /// changes are left as they are, since SQLite can't alter them and takes any value in any column.</summary>
        void AlterTable(List<Token> t, List<Token> words)
        {
            string head = "ALTER TABLE [" + words[2].Name + "] ";
            var action = words.Count > 3 ? words[3] : null;
            if (action == null) return;
            int at = t.IndexOf(action);
            if (action.Is("ADD"))
            {
                var next = words.Count > 4 ? words[4] : null;
                if (next == null || next.Is("CONSTRAINT") || next.Is("DEFAULT") || next.Is("PRIMARY") || next.Is("FOREIGN") || next.Is("UNIQUE") || next.Is("CHECK")) return;
                foreach (var def in SplitTopLevel(t, at + 1))
                    _pending.Add(TSqlRewriter.Rewrite(TSqlLexer.Tokenize(head + "ADD " + AddedColumnDefault(def))));
            }
            else if (action.Is("DROP") && words.Count > 4 && words[4].Is("COLUMN"))
            {
                foreach (var column in SplitTopLevel(t, t.IndexOf(words[4]) + 1))
                    _pending.Add(head + "DROP COLUMN " + column);
            }
            else if (!(action.Is("ALTER") || action.Is("DROP") || action.Is("WITH") || action.Is("CHECK") || action.Is("NOCHECK") || action.Is("ENABLE") || action.Is("DISABLE")))
                _pending.Add(TSqlRewriter.Rewrite(t));
        }

        /// <summary>SQLite adds a column only with a plain constant default: DEFAULT ((0)) becomes DEFAULT 0,
        /// and a function default (GETDATE(), NEWID()) is left off, so new rows get NULL there.</summary>
        static string AddedColumnDefault(string def)
        {
            def = Regex.Replace(def, @"(?i)\bDEFAULT\s*\(\s*\(?\s*(N?'[^']*'|-?[\d.]+)\s*\)?\s*\)", "DEFAULT $1");
            return Regex.Replace(def, @"(?i)(\bCONSTRAINT\s+\S+\s+)?\bDEFAULT\s*\(?\s*\w+\s*\(\s*\)\s*\)?", "");
        }

        static IEnumerable<string> SplitTopLevel(List<Token> t, int start)
        {
            t = t.ToList();
            t.Insert(start, new Token(TokenKind.Symbol, "("));
            t.Add(new Token(TokenKind.Symbol, ")"));
            return Args(t, start).Select(a => Span(t, a.Start, a.End)).Where(s => s.Length > 0);
        }

        /// <summary>EXEC sp_rename renames a table or column; any other procedure is unknown to the stand-in.</summary>
        void Execute(List<Token> words, Statement st)
        {
            var name = words.FirstOrDefault()?.Name ?? "";
            var args = words.Where(x => x.Kind == TokenKind.String).Select(x => x.StringValue).ToList();
            if (name.Equals("sp_rename", StringComparison.OrdinalIgnoreCase) && args.Count >= 2)
            {
                var parts = args[0].Split('.').Select(p => p.Trim('[', ']')).ToArray();
                bool column = args.Count > 2 && args[2].Equals("COLUMN", StringComparison.OrdinalIgnoreCase);
                _pending.Add(column ? "ALTER TABLE [" + parts[parts.Length - 2] + "] RENAME COLUMN [" + parts.Last() + "] TO [" + args[1] + "]"
                                    : "ALTER TABLE [" + parts.Last() + "] RENAME TO [" + args[1] + "]");
                return;
            }
            throw new SqlException(2812, "Could not find stored procedure '" + name + "'. (The SQL Server stand-in has no stored procedures: " + st + ")");
        }

        static SqlException Unsupported(Statement st) => new SqlException(102, "The SQL Server stand-in does not run this statement: " + st);

        void Flush()
        {
            if (_pending.Count == 0) return;
            var sql = string.Join(";\n", _pending);
            _pending.Clear();
            SqlServerCatalog.Ensure(_command.Connection, sql);
            using var cmd = _command.CreateInner(sql);
            int n = (int)Run(cmd, c => c.ExecuteNonQuery());
            _affected = _affected < 0 ? n : _affected + n;
        }

        internal static object Run(SqliteCommand cmd, Func<SqliteCommand, object> run)
        {
            try { return run(cmd); }
            catch (SqliteException ex) { throw SqlException.From(ex, cmd.CommandText); }
        }
    }
}
