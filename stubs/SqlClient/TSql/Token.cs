// Stands in for SQL Server's T-SQL parser: one token of a T-SQL batch (see TSqlLexer).
namespace System.Data.SqlClient.TSql
{
    internal enum TokenKind { Word, Identifier, String, Number, Parameter, Symbol, Space, Comment }

    internal sealed class Token
    {
        public TokenKind Kind;
        public string Text;

        public Token(TokenKind kind, string text) { Kind = kind; Text = text; }

        public bool Is(string word) => Kind == TokenKind.Word && string.Equals(Text, word, StringComparison.OrdinalIgnoreCase);
        public bool IsSymbol(string symbol) => Kind == TokenKind.Symbol && Text == symbol;
        public bool IsBlank => Kind == TokenKind.Space || Kind == TokenKind.Comment;

        /// <summary>The name of a word or identifier without its [brackets] or "quotes".</summary>
        public string Name => Kind == TokenKind.Identifier ? Text.Substring(1, Text.Length - 2).Replace("]]", "]") : Text;

        /// <summary>The value of a string literal ('..' or N'..').</summary>
        public string StringValue
        {
            get
            {
                var start = Text.IndexOf('\'');
                return Text.Substring(start + 1, Math.Max(Text.Length - start - 2, 0)).Replace("''", "'");
            }
        }

        public static Token Str(string value) => new Token(TokenKind.String, "'" + value.Replace("'", "''") + "'");
        public override string ToString() => Text;
    }
}
