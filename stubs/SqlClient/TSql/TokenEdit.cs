// Stands in for SQL Server's T-SQL parser: small helpers to walk and edit a statement's tokens.
using System.Collections.Generic;

namespace System.Data.SqlClient.TSql
{
    internal static class TokenEdit
    {
        /// <summary>Index of the next significant token after i, or -1.</summary>
        public static int Next(List<Token> t, int i)
        {
            for (i++; i < t.Count; i++) if (!t[i].IsBlank) return i;
            return -1;
        }

        /// <summary>Index of the significant token before i, or -1.</summary>
        public static int Prev(List<Token> t, int i)
        {
            for (i--; i >= 0; i--) if (!t[i].IsBlank) return i;
            return -1;
        }

        public static bool NextIs(List<Token> t, int i, string symbolOrWord)
        {
            int n = Next(t, i);
            return n >= 0 && (t[n].IsSymbol(symbolOrWord) || t[n].Is(symbolOrWord));
        }

        /// <summary>Index of the ')' that closes the '(' at open.</summary>
        public static int Close(List<Token> t, int open)
        {
            int depth = 0;
            for (int i = open; i < t.Count; i++)
            {
                if (t[i].IsSymbol("(")) depth++;
                else if (t[i].IsSymbol(")") && --depth == 0) return i;
            }
            return t.Count - 1;
        }

        /// <summary>The comma separated parts between the '(' at open and its ')' as [start, end) ranges.</summary>
        public static List<(int Start, int End)> Args(List<Token> t, int open)
        {
            var args = new List<(int, int)>();
            int close = Close(t, open), depth = 0, start = open + 1;
            for (int i = open + 1; i < close; i++)
            {
                if (t[i].IsSymbol("(")) depth++;
                else if (t[i].IsSymbol(")")) depth--;
                else if (depth == 0 && t[i].IsSymbol(",")) { args.Add((start, i)); start = i + 1; }
            }
            args.Add((start, close));
            return args;
        }

        public static string Span(List<Token> t, int start, int end) => TSqlLexer.Join(t.GetRange(start, end - start)).Trim();

        public static void Replace(List<Token> t, int start, int endInclusive, string text)
        {
            t.RemoveRange(start, endInclusive - start + 1);
            t.Insert(start, new Token(TokenKind.Word, text));
        }
    }
}
