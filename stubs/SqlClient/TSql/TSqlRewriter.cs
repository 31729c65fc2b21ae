// Stands in for SQL Server's T-SQL dialect: rewrites one T-SQL statement (DML, EF6's queries,
// and the schema script's DDL) into SQLite's dialect, only the constructs that the code sends.
// Functions that keep their call form (GETDATE, LEN, DATEADD, ...) are registered on the
// SQLite connection instead (SqlServerFunctions).
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using static System.Data.SqlClient.TSql.TokenEdit;

namespace System.Data.SqlClient.TSql
{
    internal static class TSqlRewriter
    {
        static readonly HashSet<string> TextTypes = new HashSet<string>(StringComparer.OrdinalIgnoreCase) { "char", "varchar", "nchar", "nvarchar", "text", "ntext", "sysname", "xml" };
        static readonly HashSet<string> Types = new HashSet<string>(TextTypes.Concat(new[] { "int", "bigint", "smallint", "tinyint", "bit", "money", "smallmoney", "decimal", "numeric", "float", "real", "datetime", "datetime2", "smalldatetime", "date", "time", "datetimeoffset", "uniqueidentifier", "varbinary", "binary", "image", "timestamp", "rowversion" }), StringComparer.OrdinalIgnoreCase);
        static readonly HashSet<string> StringFunctions = new HashSet<string>(StringComparer.OrdinalIgnoreCase) { "ltrim", "rtrim", "str", "upper", "lower", "substring", "replace", "tsql_left", "tsql_right", "char", "space", "ifnull", "cast", "convert", "datename", "newid" };
        static readonly HashSet<string> TableHints = new HashSet<string>(StringComparer.OrdinalIgnoreCase) { "NOLOCK", "ROWLOCK", "UPDLOCK", "HOLDLOCK", "READPAST", "TABLOCK", "TABLOCKX", "PAD_INDEX", "STATISTICS_NORECOMPUTE", "IGNORE_DUP_KEY", "ALLOW_ROW_LOCKS", "ALLOW_PAGE_LOCKS", "FILLFACTOR", "OPTIMIZE_FOR_SEQUENTIAL_KEY", "DATA_COMPRESSION", "SORT_IN_TEMPDB", "ONLINE", "DROP_EXISTING" };
        static readonly Regex UsDate = new Regex(@"^\d{1,2}/\d{1,2}/\d{4}( +\d{1,2}:\d{2}(:\d{2}(\.\d+)?)?( *[AaPp][Mm])?)?$");
        static readonly Regex IsoDate = new Regex(@"^\d{4}-\d{2}-\d{2}([ T]\d{2}:\d{2}(:\d{2}(\.\d+)?)?)?$");

        /// <summary>The statement in SQLite's dialect, after every rule below, in this order.</summary>
        public static string Rewrite(IEnumerable<Token> statement)
        {
            var passes = new Action<List<Token>>[] { Qualifiers, Convert, Casts, Functions, Literals, Concatenation, Top, OffsetFetch, Hints, InsertDelete, Joins, UpdateSet, UpdateFrom, CreateTable };
            var tokens = statement.ToList();
            foreach (var pass in passes)
            {
                pass(tokens);
                tokens = TSqlLexer.Tokenize(TSqlLexer.Join(tokens));
            }
            return TSqlLexer.Join(tokens).Trim();
        }

        /// <summary>The statement's tokens without database and schema qualifiers.</summary>
        public static List<Token> Unqualified(IEnumerable<Token> statement)
        {
            var tokens = statement.ToList();
            Qualifiers(tokens);
            return TSqlLexer.Tokenize(TSqlLexer.Join(tokens));
        }

        /// <summary>[db].[dbo].T, dbo.T and db..T become T; information_schema.x and sys.x the stand-in's views.</summary>
        static void Qualifiers(List<Token> t)
        {
            for (int i = 0; i < t.Count; i++)
            {
                if ((t[i].Kind == TokenKind.Word || t[i].Kind == TokenKind.Identifier) && NextIs(t, i, "."))
                {
                    int dot = Next(t, i), after = Next(t, dot);
                    string name = t[i].Name.ToLowerInvariant();
                    if (name == "information_schema" || name == "sys")
                    {
                        Replace(t, i, after, after < 0 ? name : (name == "sys" && t[after].Name.ToLowerInvariant() == "databases" ? "sysdatabases" : name + "_" + t[after].Name.ToLowerInvariant()));
                        continue;
                    }
                    bool dbo = name == "dbo";
                    bool twoDots = after >= 0 && t[after].IsSymbol(".");
                    if (!dbo && !twoDots) continue;
                    int end = twoDots ? after : dot;
                    int start = i, p = Prev(t, i);
                    if (dbo && p >= 0 && t[p].IsSymbol(".")) { int db = Prev(t, p); if (db >= 0 && (t[db].Kind == TokenKind.Word || t[db].Kind == TokenKind.Identifier)) start = db; }
                    // The database name goes too, so [OtherDb].dbo.T and OtherDb..T both name T in
                    // the connection's current file, while SQL Server reads T from OtherDb.
                    t.RemoveRange(start, end - start + 1);
                    i = start - 1;
                }
            }
        }

        /// <summary>CONVERT(type, expr[, style]) becomes CAST(expr AS type).</summary>
        static void Convert(List<Token> t)
        {
            for (int i = t.Count - 1; i >= 0; i--)
            {
                if (!t[i].Is("CONVERT") || !NextIs(t, i, "(")) continue;
                int open = Next(t, i);
                var args = Args(t, open);
                if (args.Count < 2) continue;
                // The style argument is dropped, so CONVERT(varchar(10), d, 103) does not give SQL
                // Server's dd/mm/yyyy text.
                Replace(t, i, Close(t, open), "CAST(" + Span(t, args[1].Start, args[1].End) + " AS " + Span(t, args[0].Start, args[0].End) + ")");
            }
        }

        /// <summary>CAST(x AS datetime/date/time) normalizes the date or time text; (MAX) lengths go.</summary>
        static void Casts(List<Token> t)
        {
            for (int i = t.Count - 1; i >= 0; i--)
            {
                if (t[i].IsSymbol("(") && NextIs(t, i, "MAX") && i > 0 && Types.Contains(t[Prev(t, i)].Name))
                {
                    t.RemoveRange(i, Close(t, i) - i + 1);
                    continue;
                }
                if (!t[i].Is("CAST") || !NextIs(t, i, "(")) continue;
                int open = Next(t, i), close = Close(t, open), depth = 0, asAt = -1;
                for (int j = open + 1; j < close; j++)
                {
                    if (t[j].IsSymbol("(")) depth++;
                    else if (t[j].IsSymbol(")")) depth--;
                    else if (depth == 0 && t[j].Is("AS")) asAt = j;
                }
                if (asAt < 0) continue;
                string type = t[Next(t, asAt)].Name.ToLowerInvariant();
                string function = type == "date" ? "tsql_date" : type.Contains("datetime") ? "tsql_datetime" : type == "time" ? "tsql_time" : null;
                if (function != null) Replace(t, i, close, function + "(" + Span(t, open + 1, asAt) + ")");
            }
        }

        /// <summary>Functions whose form differs: ISNULL, LEFT, RIGHT, SCOPE_IDENTITY, @@ globals,
        /// OBJECT_ID, COL_LENGTH, and the bare or quoted date parts of DATEADD/DATEDIFF/DATEPART/DATENAME.</summary>
        static void Functions(List<Token> t)
        {
            for (int i = t.Count - 1; i >= 0; i--)
            {
                var w = t[i];
                if (w.Kind != TokenKind.Word) continue;
                bool call = NextIs(t, i, "(");
                string name = w.Text.ToUpperInvariant();
                // @@TRANCOUNT is always 0, even inside a transaction, and @@SPID always 51, where
                // SQL Server gives the open transaction count and the session id; changes() counts
                // only rows of the last INSERT, UPDATE or DELETE, not the rows a SELECT returned
                // as @@ROWCOUNT does.
                if (call && name == "ISNULL") w.Text = "ifnull";
                else if (call && (name == "LEFT" || name == "RIGHT")) w.Text = "tsql_" + name.ToLowerInvariant();
                else if (call && name == "SCOPE_IDENTITY") w.Text = "last_insert_rowid";
                else if (name == "@@IDENTITY") w.Text = "last_insert_rowid()";
                else if (name == "@@ROWCOUNT") w.Text = "changes()";
                else if (name == "@@TRANCOUNT" || name == "@@SPID") w.Text = name == "@@SPID" ? "51" : "0";
                else if (name == "@@VERSION") w.Text = "'Microsoft SQL Server (SQLite stand-in)'";
                else if (call && (name == "OBJECT_ID" || name == "COL_LENGTH"))
                {
                    int open = Next(t, i);
                    var args = Args(t, open).Select(a => t[Next(t, a.Start - 1)]).ToList();
                    if (args.Any(a => a.Kind != TokenKind.String)) continue;
                    string table = Token.Str(UnqualifiedName(args[0].StringValue)).Text;
                    // OBJECT_ID gives the sqlite_master rowid of any object of that name, ignoring
                    // a type argument, and COL_LENGTH gives 1, not the column's length in bytes;
                    // both give NULL when nothing matches, as in SQL Server.
                    Replace(t, i, Close(t, open), name == "OBJECT_ID"
                        ? "(SELECT rowid FROM main.sqlite_master WHERE name = " + table + " COLLATE NOCASE)"
                        : "(SELECT 1 FROM pragma_table_info(" + table + ") WHERE name = " + args[1].Text + " COLLATE NOCASE)");
                }
                else if (call && (name == "DATEADD" || name == "DATEDIFF" || name == "DATEPART" || name == "DATENAME"))
                {
                    int part = Next(t, Next(t, i));
                    if (t[part].Kind == TokenKind.Word || t[part].Kind == TokenKind.Identifier) t[part] = Token.Str(t[part].Name);
                }
            }
        }

        static string UnqualifiedName(string name) => name.Split('.').Last().Trim('[', ']');

        /// <summary>Date literals ('3/5/2024 14:05', '2024-03-05', '2024-03-05T14:05') become the text that
        /// dates are kept in ('2024-03-05 14:05:00'), so that they compare as SQL Server compares dates.</summary>
        static void Literals(List<Token> t)
        {
            // Every string literal shaped like a date is rewritten, also one stored in or compared
            // with a text column, where SQL Server keeps the text as written; the month is always
            // read first, as en-US does, whatever the session's DATEFORMAT.
            foreach (var s in t.Where(x => x.Kind == TokenKind.String))
            {
                var v = s.StringValue.Trim();
                if ((UsDate.IsMatch(v) || IsoDate.IsMatch(v)) && DateTime.TryParse(v, Globalization.CultureInfo.GetCultureInfo("en-US"), Globalization.DateTimeStyles.None, out var d))
                    s.Text = Token.Str(SqlServerFunctions.DateText(d)).Text;
            }
        }

        /// <summary>'+' beside a string literal or a string function joins strings: '||'.</summary>
        static void Concatenation(List<Token> t)
        {
            for (int i = 0; i < t.Count; i++)
            {
                if (!t[i].IsSymbol("+")) continue;
                int p = Prev(t, i), n = Next(t, i);
                // A '+' beside any string literal becomes '||', so '1' + 2 gives '12' where SQL
                // Server converts to int and gives 3; between two text columns or variables '+'
                // stays addition, which SQLite does on numbers.
                if (IsStringOperand(t, p, before: true) || IsStringOperand(t, n, before: false)) t[i].Text = "||";
            }
        }

        static bool IsStringOperand(List<Token> t, int i, bool before)
        {
            if (i < 0) return false;
            if (t[i].Kind == TokenKind.String || t[i].IsSymbol("||")) return true;
            if (!before) return t[i].Kind == TokenKind.Word && StringFunctions.Contains(t[i].Text) && NextIs(t, i, "(") && !(t[i].Is("CAST") && !CastsToText(t, Next(t, i)));
            if (!t[i].IsSymbol(")")) return false;
            int depth = 0, open = i;
            for (; open >= 0; open--) { if (t[open].IsSymbol(")")) depth++; else if (t[open].IsSymbol("(") && --depth == 0) break; }
            int f = Prev(t, open);
            return f >= 0 && t[f].Kind == TokenKind.Word && StringFunctions.Contains(t[f].Text) && !(t[f].Is("CAST") && !CastsToText(t, open));
        }

        static bool CastsToText(List<Token> t, int open)
        {
            int close = Close(t, open);
            for (int j = close - 1; j > open; j--) if (t[j].Is("AS")) return TextTypes.Contains(t[Next(t, j)].Name);
            return false;
        }

        /// <summary>SELECT [DISTINCT] TOP n / TOP (n) [WITH TIES] becomes LIMIT n at the end of that SELECT.</summary>
        static void Top(List<Token> t)
        {
            for (int i = t.Count - 1; i >= 0; i--)
            {
                if (!t[i].Is("TOP")) continue;
                int p = Prev(t, i);
                if (p < 0 || !(t[p].Is("SELECT") || t[p].Is("DISTINCT") || t[p].Is("ALL"))) continue;
                int n = Next(t, i), last = n;
                string count = t[n].IsSymbol("(") ? Span(t, n + 1, (last = Close(t, n))) : t[n].Text;
                // PERCENT and WITH TIES are dropped, so TOP 10 PERCENT gives at most 10 rows, and
                // tied rows past the limit are not added as SQL Server would add them.
                if (NextIs(t, last, "PERCENT")) last = Next(t, last);
                if (NextIs(t, last, "WITH") && NextIs(t, Next(t, last), "TIES")) last = Next(t, Next(t, last));
                int depth = 0, end = last + 1;
                for (; end < t.Count; end++)
                {
                    if (t[end].IsSymbol("(")) depth++;
                    else if (t[end].IsSymbol(")") && --depth < 0) break;
                    else if (depth == 0 && t[end].IsSymbol(";")) break;
                }
                t.Insert(end, new Token(TokenKind.Word, " LIMIT " + count + " "));
                t.RemoveRange(i, last - i + 1);
            }
        }

        /// <summary>OFFSET n ROWS [FETCH NEXT m ROWS ONLY] becomes LIMIT m OFFSET n.</summary>
        static void OffsetFetch(List<Token> t)
        {
            for (int i = 0; i < t.Count; i++)
            {
                if (!t[i].Is("OFFSET")) continue;
                int rows = i + 1;
                while (rows < t.Count && !t[rows].Is("ROWS") && !t[rows].Is("ROW") && !t[rows].IsSymbol(";") && !t[rows].IsSymbol(")")) rows++;
                if (rows >= t.Count || !(t[rows].Is("ROWS") || t[rows].Is("ROW"))) continue;
                string offset = Span(t, i + 1, rows), limit = "-1";
                int end = rows;
                if (NextIs(t, rows, "FETCH"))
                {
                    int first = Next(t, Next(t, rows)), only = first;
                    while (only < t.Count && !t[only].Is("ONLY")) only++;
                    int unit = Prev(t, only);
                    limit = Span(t, first + 1, unit);
                    end = only;
                }
                Replace(t, i, end, "LIMIT " + limit + " OFFSET " + offset);
            }
        }

        /// <summary>Table and index options that SQLite has no use for: WITH (NOLOCK ...), ON [PRIMARY],
        /// TEXTIMAGE_ON, [NON]CLUSTERED, ROWGUIDCOL, NOT FOR REPLICATION.</summary>
        static void Hints(List<Token> t)
        {
            for (int i = t.Count - 1; i >= 0; i--)
            {
                int n = Next(t, i);
                if (t[i].Is("WITH") && n >= 0 && t[n].IsSymbol("(") && Next(t, n) >= 0 && TableHints.Contains(t[Next(t, n)].Name))
                    t.RemoveRange(i, Close(t, n) - i + 1);
                else if ((t[i].Is("ON") || t[i].Is("TEXTIMAGE_ON")) && n >= 0 && t[n].Name.Equals("PRIMARY", StringComparison.OrdinalIgnoreCase) && !NextIs(t, n, "KEY"))
                    t.RemoveRange(i, n - i + 1);
                else if (t[i].Is("CLUSTERED") || t[i].Is("NONCLUSTERED") || t[i].Is("ROWGUIDCOL"))
                    t.RemoveAt(i);
                else if (t[i].Is("NOT") && n >= 0 && t[n].Is("FOR") && NextIs(t, n, "REPLICATION"))
                    t.RemoveRange(i, Next(t, n) - i + 1);
            }
        }

        /// <summary>INSERT T / DELETE T (no INTO / FROM, as EF6 writes them) get the word SQLite needs.</summary>
        static void InsertDelete(List<Token> t)
        {
            int first = Next(t, -1);
            if (first < 0) return;
            int n = Next(t, first);
            if (t[first].Is("INSERT") && n >= 0 && !t[n].Is("INTO")) t.Insert(first + 1, new Token(TokenKind.Word, " INTO"));
            if (t[first].Is("DELETE") && n >= 0 && !t[n].Is("FROM")) t.Insert(first + 1, new Token(TokenKind.Word, " FROM"));
        }

        /// <summary>A JOIN B JOIN C ON c1 ON c2 (joins nested without parentheses) becomes
        /// A JOIN (B JOIN C ON c1) ON c2, the form SQLite reads.</summary>
        static void Joins(List<Token> t)
        {
            var stacks = new Dictionary<int, List<(int Table, bool Nested)>>();
            int depth = 0;
            for (int i = 0; i < t.Count; i++)
            {
                if (t[i].IsSymbol("(")) { depth++; stacks.Remove(depth); continue; }
                if (t[i].IsSymbol(")")) { stacks.Remove(depth); depth--; continue; }
                if (!stacks.TryGetValue(depth, out var open)) stacks[depth] = open = new List<(int, bool)>();
                if (t[i].Is("JOIN") && Prev(t, i) >= 0 && !t[Prev(t, i)].Is("CROSS"))
                {
                    if (open.Count > 0) open[open.Count - 1] = (open[open.Count - 1].Table, true);
                    open.Add((Next(t, i), false));
                }
                else if (t[i].Is("ON") && open.Count > 0)
                {
                    var join = open[open.Count - 1];
                    open.RemoveAt(open.Count - 1);
                    if (!join.Nested) continue;
                    t.Insert(i, new Token(TokenKind.Symbol, ") "));
                    t.Insert(join.Table, new Token(TokenKind.Symbol, "("));
                    i += 2;
                }
            }
        }

        /// <summary>UPDATE T SET T.Column = ... : SQLite takes the column name alone.</summary>
        static void UpdateSet(List<Token> t)
        {
            int first = Next(t, -1);
            if (first < 0 || !t[first].Is("UPDATE")) return;
            int depth = 0;
            bool inSet = false;
            for (int i = first; i < t.Count; i++)
            {
                if (t[i].IsSymbol("(")) depth++;
                else if (t[i].IsSymbol(")")) depth--;
                else if (depth == 0 && t[i].Is("SET")) inSet = true;
                else if (depth == 0 && (t[i].Is("WHERE") || t[i].Is("FROM"))) return;
                else if (inSet && depth == 0 && (t[i].Kind == TokenKind.Word || t[i].Kind == TokenKind.Identifier) && NextIs(t, i, ".")
                         && (Prev(t, i) < 0 || t[Prev(t, i)].Is("SET") || t[Prev(t, i)].IsSymbol(",")))
                    t.RemoveRange(i, Next(t, i) - i + 1);
            }
        }

        /// <summary>UPDATE T SET ... FROM T JOIN ... [WHERE ...]: SQLite's UPDATE can't name T again in a FROM,
        /// so the rows are picked by rowid: UPDATE T SET ... WHERE rowid IN (SELECT T.rowid FROM T JOIN ... [WHERE ...]).</summary>
        static void UpdateFrom(List<Token> t)
        {
            int first = Next(t, -1);
            if (first < 0 || !t[first].Is("UPDATE")) return;
            int target = Next(t, first), depth = 0;
            for (int i = target + 1; i < t.Count; i++)
            {
                if (t[i].IsSymbol("(")) depth++;
                else if (t[i].IsSymbol(")")) depth--;
                else if (depth == 0 && t[i].Is("FROM"))
                {
                    Replace(t, i, t.Count - 1, "WHERE rowid IN (SELECT " + t[target].Text + ".rowid " + Span(t, i, t.Count) + ")");
                    return;
                }
            }
        }

        /// <summary>CREATE TABLE / ALTER TABLE ADD column definitions: IDENTITY becomes INTEGER PRIMARY KEY
        /// AUTOINCREMENT, text (and guid) columns compare case-insensitively as SQL Server's default collation does,
        /// DEFAULT f() gets the parentheses SQLite needs.</summary>
        static void CreateTable(List<Token> t)
        {
            int first = Next(t, -1);
            if (first < 0 || !(t[first].Is("CREATE") || t[first].Is("ALTER")) || !NextIs(t, first, "TABLE")) return;
            int open = t.FindIndex(x => x.IsSymbol("("));
            bool create = t[first].Is("CREATE");
            if (!create) open = t.FindIndex(x => x.Is("ADD"));
            if (open < 0) return;
            var defs = create ? Args(t, open) : new List<(int Start, int End)> { (open + 1, t.Count) };
            var identity = defs.Select(d => t.GetRange(d.Start, d.End - d.Start)).FirstOrDefault(d => d.Any(x => x.Is("IDENTITY")));
            string identityName = identity?.First(x => !x.IsBlank).Name;
            for (int k = defs.Count - 1; k >= 0; k--)
            {
                var (start, end) = defs[k];
                var def = t.GetRange(start, end - start);
                var head = def.FirstOrDefault(x => !x.IsBlank);
                if (head == null) continue;
                // An IDENTITY column is replaced whole by its name and INTEGER PRIMARY KEY
                // AUTOINCREMENT, so IDENTITY(100, 5) still starts at 1 and steps by 1, unlike SQL
                // Server.
                string text;
                if (head.Is("CONSTRAINT") || head.Is("PRIMARY") || head.Is("UNIQUE") || head.Is("FOREIGN") || head.Is("CHECK"))
                {
                    if (!def.Any(x => x.Is("PRIMARY")) || identityName == null) continue;
                    var keys = def.SkipWhile(x => !x.IsSymbol("(")).Where(x => x.Kind == TokenKind.Word || x.Kind == TokenKind.Identifier).Where(x => !x.Is("ASC") && !x.Is("DESC")).Select(x => x.Name).ToList();
                    // With an IDENTITY column present, a primary key on other columns becomes
                    // UNIQUE, since the identity column holds SQLite's primary key; unlike SQL
                    // Server's key, UNIQUE alone does not forbid NULL in those columns.
                    text = keys.Count == 1 && keys[0].Equals(identityName, StringComparison.OrdinalIgnoreCase) ? null : " UNIQUE (" + string.Join(", ", keys.Select(x => "[" + x + "]")) + ")";
                    if (text == null) { t.RemoveRange(start - 1, end - start + 1); continue; }
                }
                else if (def.Any(x => x.Is("IDENTITY")))
                    text = " " + head.Text + " INTEGER PRIMARY KEY AUTOINCREMENT";
                else
                {
                    int typeAt = def.IndexOf(head) + 1;
                    while (typeAt < def.Count && def[typeAt].IsBlank) typeAt++;
                    if (typeAt < def.Count && def[typeAt].Kind == TokenKind.Identifier && Types.Contains(def[typeAt].Name)) def[typeAt] = new Token(TokenKind.Word, def[typeAt].Name);
                    for (int j = def.Count - 2; j >= 0; j--)
                        if (def[j].Is("DEFAULT") && Next(def, j) >= 0 && def[Next(def, j)].Kind == TokenKind.Word && NextIs(def, Next(def, j), "("))
                        {
                            int f = Next(def, j), close = Close(def, Next(def, f));
                            def.Insert(close + 1, new Token(TokenKind.Symbol, ")"));
                            def.Insert(f, new Token(TokenKind.Symbol, "("));
                        }
                    text = TSqlLexer.Join(def);
                    bool caseless = typeAt < def.Count && (TextTypes.Contains(def[typeAt].Name) || def[typeAt].Is("uniqueidentifier"));
                    // NOCASE folds only ASCII letters, so 'É' and 'é' still differ here, while SQL
                    // Server's case-insensitive collations treat them as equal.
                    if (caseless && !def.Any(x => x.Is("COLLATE"))) text = text.TrimEnd() + " COLLATE NOCASE";
                }
                t.RemoveRange(start, end - start);
                t.Insert(start, new Token(TokenKind.Word, text));
            }
        }
    }
}
