// Stands in for System.Data.SqlClient.SqlDataReader: reads SQLite rows and gives each value the
// .NET type that SQL Server would, from the column's declared T-SQL type (datetime -> DateTime,
// time -> TimeSpan, money/decimal -> Decimal, bit -> Boolean, uniqueidentifier -> Guid, int -> Int32, ...).
using System.Collections;
using System.Collections.Generic;
using System.Data.Common;
using System.Globalization;
using Microsoft.Data.Sqlite;

namespace System.Data.SqlClient
{
    /// <summary>
    /// Wraps a SQLite reader and converts values by declared column type; with no SQLite reader it
    /// has no columns or rows and reports only the affected count.
    /// </summary>
    public sealed class SqlDataReader : DbDataReader
    {
        /// <summary>
        /// Maps real to Double, whereas SqlClient gives Single for a real column.
        /// </summary>
        static readonly Dictionary<string, Type> DeclaredTypes = new Dictionary<string, Type>(StringComparer.OrdinalIgnoreCase)
        {
            ["int"] = typeof(int), ["integer"] = typeof(int), ["bigint"] = typeof(long), ["smallint"] = typeof(short), ["tinyint"] = typeof(byte),
            ["bit"] = typeof(bool), ["money"] = typeof(decimal), ["smallmoney"] = typeof(decimal), ["decimal"] = typeof(decimal), ["numeric"] = typeof(decimal),
            ["float"] = typeof(double), ["real"] = typeof(double), ["datetime"] = typeof(DateTime), ["datetime2"] = typeof(DateTime),
            ["smalldatetime"] = typeof(DateTime), ["date"] = typeof(DateTime), ["time"] = typeof(TimeSpan), ["uniqueidentifier"] = typeof(Guid),
            ["char"] = typeof(string), ["varchar"] = typeof(string), ["nchar"] = typeof(string), ["nvarchar"] = typeof(string), ["text"] = typeof(string),
            ["ntext"] = typeof(string), ["xml"] = typeof(string), ["sysname"] = typeof(string),
            ["varbinary"] = typeof(byte[]), ["binary"] = typeof(byte[]), ["image"] = typeof(byte[]), ["blob"] = typeof(byte[]), ["timestamp"] = typeof(byte[]), ["rowversion"] = typeof(byte[]),
        };

        readonly SqliteDataReader _inner;
        readonly SqliteCommand _command;
        readonly int _affectedBefore;
        readonly CommandBehavior _behavior;
        readonly SqlConnection _connection;
        bool _closed;

        internal SqlDataReader(SqliteDataReader inner, SqliteCommand command, int affectedBefore, CommandBehavior behavior, SqlConnection connection)
        {
            _inner = inner;
            _command = command;
            _affectedBefore = affectedBefore;
            _behavior = behavior;
            _connection = connection;
        }

        public override int FieldCount => _inner?.FieldCount ?? 0;
        public override int VisibleFieldCount => FieldCount;
        public override bool HasRows => _inner?.HasRows ?? false;
        public override bool IsClosed => _closed;
        public override int Depth => 0;
        public override int RecordsAffected => _inner == null ? _affectedBefore : _affectedBefore < 0 ? _inner.RecordsAffected : _affectedBefore + Math.Max(_inner.RecordsAffected, 0);
        public SqlConnection Connection => _connection;

        public override bool Read() => _inner != null && Wrap(() => _inner.Read());
        public override bool NextResult() => _inner != null && Wrap(() => _inner.NextResult());

        public override void Close()
        {
            if (_closed) return;
            _closed = true;
            _inner?.Dispose();
            _command?.Dispose();
            if ((_behavior & CommandBehavior.CloseConnection) != 0) _connection?.Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Close();
            base.Dispose(disposing);
        }

        T Wrap<T>(Func<T> f)
        {
            try { return f(); }
            catch (SqliteException ex) { throw SqlException.From(ex, _command?.CommandText); }
        }

        /// <summary>The column's name as SQL Server gives it: SQLite marks a repeated name of nested joins "Name:1".</summary>
        public override string GetName(int ordinal) => System.Text.RegularExpressions.Regex.Replace(_inner.GetName(ordinal), @":\d+$", "");

        public override int GetOrdinal(string name)
        {
            for (int i = 0; i < FieldCount; i++) if (GetName(i) == name) return i;
            for (int i = 0; i < FieldCount; i++) if (string.Equals(GetName(i), name, StringComparison.OrdinalIgnoreCase)) return i;
            throw new IndexOutOfRangeException(name);
        }

        /// <summary>The T-SQL type name the column was declared with, without its length, or null for an expression.</summary>
        string Declared(int ordinal)
        {
            var raw = _inner.GetDataTypeName(ordinal);
            var paren = raw.IndexOf('(');
            var name = (paren >= 0 ? raw.Substring(0, paren) : raw).Trim();
            return DeclaredTypes.ContainsKey(name) && !(name is "INTEGER" or "REAL" or "TEXT" or "BLOB" && raw == name) ? name : raw == "INTEGER" ? "integer" : null;
        }

        public override string GetDataTypeName(int ordinal) => (Declared(ordinal) ?? _inner.GetDataTypeName(ordinal)).ToLowerInvariant();

        public override Type GetFieldType(int ordinal)
        {
            var declared = Declared(ordinal);
            if (declared != null) return DeclaredTypes[declared];
            // An expression's type comes from the value at the reader's position, or object when
            // that is null or there are no rows, whereas SqlClient gives the type the server
            // reports for the column.
            var v = _inner.HasRows && !_inner.IsDBNull(ordinal) ? Raw(ordinal) : null;
            return v == null ? typeof(object) : v.GetType();
        }

        object Raw(int ordinal)
        {
            var v = _inner.GetValue(ordinal);
            // Whole numbers in Int32 range come back as int and larger ones as long, so an
            // expression's value type can differ from row to row.
            return v is long l && l >= int.MinValue && l <= int.MaxValue ? (int)l : v;
        }

        public override object GetValue(int ordinal)
        {
            if (_inner.IsDBNull(ordinal)) return DBNull.Value;
            var declared = Declared(ordinal);
            var value = Raw(ordinal);
            // An expression has no declared type: in a statement that casts to time, a time's text is a time.
            if (declared == null) return value is string s && _command?.CommandText.Contains("tsql_time(") == true && SqlServerFunctions.IsTimeText(s) ? SqlServerFunctions.ToTime(s) : value;
            var type = DeclaredTypes[declared];
            // A value that cannot be converted comes back as stored, whereas SqlClient returns the
            // column's type.
            try { return To(type, value); }
            catch (FormatException) { return value; }
            catch (InvalidCastException) { return value; }
            catch (OverflowException) { return value; }
        }

        static object To(Type type, object value)
        {
            if (value.GetType() == type) return value;
            if (type == typeof(DateTime)) return SqlServerFunctions.ToDate(value) ?? value;
            if (type == typeof(TimeSpan)) return SqlServerFunctions.ToTime(value) ?? value;
            if (type == typeof(bool)) return value is string s ? (object)(bool.TryParse(s, out var b) ? b : s != "0") : Convert.ToInt64(value, CultureInfo.InvariantCulture) != 0;
            if (type == typeof(Guid)) return value is byte[] bytes ? new Guid(bytes) : Guid.Parse(Convert.ToString(value, CultureInfo.InvariantCulture));
            if (type == typeof(byte[])) return value is string text ? Text.Encoding.UTF8.GetBytes(text) : value;
            if (type == typeof(int) && value is long) return value;
            return Convert.ChangeType(value, type, CultureInfo.InvariantCulture);
        }

        public override object this[int ordinal] => GetValue(ordinal);
        public override object this[string name] => GetValue(GetOrdinal(name));
        public override bool IsDBNull(int ordinal) => _inner.IsDBNull(ordinal);

        public override int GetValues(object[] values)
        {
            int n = Math.Min(values.Length, FieldCount);
            for (int i = 0; i < n; i++) values[i] = GetValue(i);
            return n;
        }

        /// <summary>
        /// These getters convert any value that fits, whereas SqlClient throws InvalidCastException
        /// when the column's type differs from the one asked for.
        /// </summary>
        public override bool GetBoolean(int ordinal) => (bool)To(typeof(bool), GetValue(ordinal));
        public override byte GetByte(int ordinal) => Convert.ToByte(GetValue(ordinal));
        public override char GetChar(int ordinal) => Convert.ToChar(GetValue(ordinal));
        public override DateTime GetDateTime(int ordinal) => (DateTime)To(typeof(DateTime), GetValue(ordinal));
        public override decimal GetDecimal(int ordinal) => Convert.ToDecimal(GetValue(ordinal), CultureInfo.InvariantCulture);
        public override double GetDouble(int ordinal) => Convert.ToDouble(GetValue(ordinal), CultureInfo.InvariantCulture);
        public override float GetFloat(int ordinal) => Convert.ToSingle(GetValue(ordinal), CultureInfo.InvariantCulture);
        public override Guid GetGuid(int ordinal) => (Guid)To(typeof(Guid), GetValue(ordinal));
        public override short GetInt16(int ordinal) => Convert.ToInt16(GetValue(ordinal), CultureInfo.InvariantCulture);
        public override int GetInt32(int ordinal) => Convert.ToInt32(GetValue(ordinal), CultureInfo.InvariantCulture);
        public override long GetInt64(int ordinal) => Convert.ToInt64(GetValue(ordinal), CultureInfo.InvariantCulture);
        public override string GetString(int ordinal) => Convert.ToString(GetValue(ordinal), CultureInfo.InvariantCulture);
        public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length) => _inner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length);
        public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length) => _inner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length);
        public override IEnumerator GetEnumerator() => new DbEnumerator(this, (_behavior & CommandBehavior.CloseConnection) != 0);
    }
}
