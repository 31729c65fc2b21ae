// Stands in for SQL Server's T-SQL parser: splits a batch into tokens, keeping every character,
// so that a rewritten batch is the tokens' texts joined again.
using System.Collections.Generic;
using System.Text;

namespace System.Data.SqlClient.TSql
{
    internal static class TSqlLexer
    {
        public static List<Token> Tokenize(string sql)
        {
            var tokens = new List<Token>();
            int i = 0, n = sql.Length;
            while (i < n)
            {
                char c = sql[i];
                int start = i;
                if (char.IsWhiteSpace(c))
                {
                    while (i < n && char.IsWhiteSpace(sql[i])) i++;
                    tokens.Add(new Token(TokenKind.Space, sql.Substring(start, i - start)));
                }
                else if (c == '-' && At(sql, i + 1) == '-')
                {
                    while (i < n && sql[i] != '\n') i++;
                    tokens.Add(new Token(TokenKind.Comment, sql.Substring(start, i - start)));
                }
                else if (c == '/' && At(sql, i + 1) == '*')
                {
                    var end = sql.IndexOf("*/", i + 2, StringComparison.Ordinal);
                    i = end < 0 ? n : end + 2;
                    tokens.Add(new Token(TokenKind.Comment, sql.Substring(start, i - start)));
                }
                else if (c == '\'' || ((c == 'N' || c == 'n') && At(sql, i + 1) == '\''))
                {
                    i = Quoted(sql, c == '\'' ? i : i + 1, '\'');
                    // N'..' is unicode in T-SQL; every SQLite string is.
                    tokens.Add(new Token(TokenKind.String, sql.Substring(c == '\'' ? start : start + 1, i - (c == '\'' ? start : start + 1))));
                }
                else if (c == '[')
                {
                    i = Quoted(sql, i, ']');
                    tokens.Add(new Token(TokenKind.Identifier, sql.Substring(start, i - start)));
                }
                else if (c == '"')
                {
                    i = Quoted(sql, i, '"');
                    tokens.Add(new Token(TokenKind.Identifier, "[" + sql.Substring(start + 1, i - start - 2) + "]"));
                }
                else if (c == '@' || c == '#' || char.IsLetter(c) || c == '_')
                {
                    i++;
                    while (i < n && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_' || sql[i] == '@' || sql[i] == '#' || sql[i] == '$')) i++;
                    var text = sql.Substring(start, i - start);
                    tokens.Add(new Token(c == '@' && !text.StartsWith("@@") ? TokenKind.Parameter : TokenKind.Word, text));
                }
                else if (char.IsDigit(c) || (c == '.' && char.IsDigit(At(sql, i + 1))))
                {
                    while (i < n && (char.IsDigit(sql[i]) || sql[i] == '.')) i++;
                    if (i < n && (sql[i] == 'e' || sql[i] == 'E') && (char.IsDigit(At(sql, i + 1)) || ((At(sql, i + 1) == '-' || At(sql, i + 1) == '+') && char.IsDigit(At(sql, i + 2))))) { i += 2; while (i < n && char.IsDigit(sql[i])) i++; }
                    tokens.Add(new Token(TokenKind.Number, sql.Substring(start, i - start)));
                    // SQL Server ends a number where a word starts ("1Order By"); SQLite needs a space there.
                    if (i < n && (char.IsLetter(sql[i]) || sql[i] == '_')) tokens.Add(new Token(TokenKind.Space, " "));
                }
                else
                {
                    i++;
                    var two = i < n ? sql.Substring(start, 2) : null;
                    if (two is "<>" or "<=" or ">=" or "!=" or "+=" or "-=" or "||" or "::") i++;
                    tokens.Add(new Token(TokenKind.Symbol, sql.Substring(start, i - start)));
                }
            }
            return tokens;
        }

        public static string Join(IEnumerable<Token> tokens)
        {
            var sb = new StringBuilder();
            foreach (var t in tokens) sb.Append(t.Text);
            return sb.ToString();
        }

        static char At(string s, int i) => i < s.Length ? s[i] : '\0';

        static int Quoted(string s, int i, char close)
        {
            i++;
            while (i < s.Length)
            {
                if (s[i] == close)
                {
                    if (i + 1 < s.Length && s[i + 1] == close) { i += 2; continue; }
                    return i + 1;
                }
                i++;
            }
            // An unclosed quote or bracket runs to the end of the text, where SQL Server fails
            // with an unclosed quotation mark error.
            return s.Length;
        }
    }
}
