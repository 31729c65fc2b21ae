// Stands in for System.Data.SqlClient.SqlException: what SQL Server reports, with SQL Server's
// error numbers for the SQLite errors that have one (208 no such table, 207 no such column,
// 2627 duplicate key, 515 null, 547 foreign key, 2714 exists, 102 syntax, 4060 no database).
using System.Data.Common;
using Microsoft.Data.Sqlite;

namespace System.Data.SqlClient
{
    public sealed class SqlException : DbException
    {
        internal SqlException(int number, string message, Exception inner = null) : base(message, inner)
        {
            Errors = new SqlErrorCollection(new SqlError(number, message));
            HResult = unchecked((int)0x80131904);
        }

        public SqlErrorCollection Errors { get; }
        public int Number => Errors[0].Number;
        public byte Class => Errors[0].Class;
        public byte State => Errors[0].State;
        public int LineNumber => Errors[0].LineNumber;
        public string Procedure => Errors[0].Procedure;
        public string Server => Errors[0].Server;
        public Guid ClientConnectionId => Guid.Empty;

        /// <summary>The SQLite error as SQL Server would number it; the SQLite statement follows the message.</summary>
        internal static SqlException From(SqliteException ex, string sql)
        {
            var m = ex.Message;
            int number = m.Contains("no such table") ? 208 : m.Contains("no such column") ? 207 : m.Contains("UNIQUE constraint") ? 2627
                : m.Contains("NOT NULL constraint") ? 515 : m.Contains("FOREIGN KEY constraint") ? 547 : m.Contains("already exists") ? 2714
                : m.Contains("duplicate column") ? 2705 : m.Contains("syntax error") ? 102 : m.Contains("no such function") ? 195 : 50000;
            return new SqlException(number, m + " (SQLite statement: " + sql + ")", ex);
        }
    }
}
