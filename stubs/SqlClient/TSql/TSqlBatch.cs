// Stands in for SQL Server's batch parser: splits a T-SQL batch into its statements (T-SQL needs
// no ';' between them) and IF ... [ELSE ...] blocks, which SqlCommand runs one by one on SQLite.
using System.Collections.Generic;
using System.Linq;

namespace System.Data.SqlClient.TSql
{
    internal class Statement
    {
        public List<Token> Tokens = new List<Token>();
        public string FirstWord => Tokens.FirstOrDefault(t => !t.IsBlank)?.Text.ToUpperInvariant() ?? "";
        public override string ToString() => TSqlLexer.Join(Tokens);
    }

    internal sealed class IfStatement : Statement
    {
        public List<Token> Condition = new List<Token>();
        public List<Statement> Then = new List<Statement>();
        public List<Statement> Else = new List<Statement>();
    }

    internal sealed class TSqlBatch
    {
        static readonly HashSet<string> StatementStarts = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "CREATE", "ALTER", "DROP", "INSERT", "UPDATE", "DELETE", "SELECT", "SET", "TRUNCATE", "DECLARE",
            "EXEC", "EXECUTE", "IF", "PRINT", "USE", "BEGIN", "DBCC", "COMMIT", "ROLLBACK", "ELSE", "END", "GO",
        };

        readonly List<Token> _tokens;
        int _pos;

        TSqlBatch(List<Token> tokens) { _tokens = tokens; }

        public static List<Statement> Parse(string sql)
        {
            var batch = new TSqlBatch(TSqlLexer.Tokenize(sql));
            var list = new List<Statement>();
            while (batch.SkipSeparators()) list.AddRange(batch.ParseOne());
            return list;
        }

        Token Current => _pos < _tokens.Count ? _tokens[_pos] : null;

        /// <summary>Skips blanks, ';' and GO lines; false at the end of the batch.</summary>
        bool SkipSeparators()
        {
            while (Current != null && (Current.IsBlank || Current.IsSymbol(";") || Current.Is("GO"))) _pos++;
            return Current != null;
        }

        IEnumerable<Statement> ParseOne()
        {
            if (Current.Is("BEGIN") && !NextWordIs("TRAN", "TRANSACTION"))
            {
                _pos++;
                var block = new List<Statement>();
                while (SkipSeparators() && !Current.Is("END")) block.AddRange(ParseOne());
                // An unclosed BEGIN takes the rest of the batch and is accepted here, while SQL
                // Server rejects it as a syntax error.
                _pos++;
                return block;
            }
            if (Current.Is("IF")) return new[] { ParseIf() };
            return new[] { ParseSimple() };
        }

        Statement ParseIf()
        {
            var st = new IfStatement();
            st.Tokens.Add(Current);
            _pos++;
            int depth = 0;
            while (Current != null && !(depth == 0 && st.Condition.Any(t => !t.IsBlank) && Current.Kind == TokenKind.Word && StatementStarts.Contains(Current.Text)))
            {
                depth += Current.IsSymbol("(") ? 1 : Current.IsSymbol(")") ? -1 : 0;
                st.Condition.Add(Current);
                _pos++;
            }
            if (SkipSeparators()) st.Then.AddRange(ParseOne());
            int back = _pos;
            if (SkipSeparators() && Current.Is("ELSE")) { _pos++; if (SkipSeparators()) st.Else.AddRange(ParseOne()); }
            else _pos = back;
            return st;
        }

        Statement ParseSimple()
        {
            var st = new Statement();
            int depth = 0, caseDepth = 0;
            string first = Current.Text.ToUpperInvariant();
            Token previous = null;
            while (Current != null)
            {
                var t = Current;
                if (depth == 0 && t.Is("VALUES")) first = "INSERT VALUES";
                if (depth == 0 && caseDepth == 0 && previous != null && (t.IsSymbol(";") || (t.Kind == TokenKind.Word && StartsNew(first, previous, t, NextWord()))))
                    break;
                if (t.IsSymbol("(")) depth++;
                else if (t.IsSymbol(")")) depth--;
                else if (t.Is("CASE")) caseDepth++;
                else if (t.Is("END") && caseDepth > 0) caseDepth--;
                st.Tokens.Add(t);
                if (!t.IsBlank) previous = t;
                _pos++;
            }
            return st;
        }

        static bool StartsNew(string first, Token previous, Token t, Token next)
        {
            if (!StatementStarts.Contains(t.Text)) return false;
            if ((t.Is("ALTER") || t.Is("DROP")) && next != null && (next.Is("COLUMN") || next.Is("CONSTRAINT"))) return false;
            // GO ends a statement here, though SQL Server's engine rejects GO as a syntax error;
            // only client tools such as sqlcmd split scripts into batches on it.
            if (t.Is("GO")) return true;
            if ((t.Is("UPDATE") || t.Is("DELETE")) && previous.Is("ON")) return false;
            if (t.Is("SET")) return first != "UPDATE" && first != "ALTER";
            if (t.Is("SELECT")) return first != "INSERT" && first != "CREATE" && first != "ALTER" && !(previous.Is("UNION") || previous.Is("ALL") || previous.Is("EXCEPT") || previous.Is("INTERSECT"));
            if (t.Is("IF")) return !(previous.Is("TABLE") || previous.Is("VIEW") || previous.Is("INDEX") || previous.Is("DATABASE"));
            return true;
        }

        Token NextWord()
        {
            for (int i = _pos + 1; i < _tokens.Count; i++)
                if (!_tokens[i].IsBlank) return _tokens[i];
            return null;
        }

        bool NextWordIs(params string[] words) => NextWord() is Token next && words.Any(w => next.Is(w));
    }
}
