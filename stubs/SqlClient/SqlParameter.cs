// Stands in for System.Data.SqlClient.SqlParameter: a T-SQL @parameter, handed to SQLite with its
// value in the form the stand-in keeps (dates as ISO text, bit as 0/1, guids as upper-case text).
using System.Data.Common;
using Microsoft.Data.Sqlite;

namespace System.Data.SqlClient
{
    /// <summary>
    /// Keeps a T-SQL parameter and hands its value to SQLite; decimals go as double, so they can
    /// lose digits that SqlClient would send.
    /// </summary>
    public sealed class SqlParameter : DbParameter, ICloneable
    {
        string _name = "";
        SqlDbType? _sqlDbType;

        public SqlParameter() { }
        public SqlParameter(string parameterName, object value) { ParameterName = parameterName; Value = value; }
        public SqlParameter(string parameterName, SqlDbType dbType) { ParameterName = parameterName; SqlDbType = dbType; }
        public SqlParameter(string parameterName, SqlDbType dbType, int size) : this(parameterName, dbType) { Size = size; }
        public SqlParameter(string parameterName, SqlDbType dbType, int size, string sourceColumn) : this(parameterName, dbType, size) { SourceColumn = sourceColumn; }

        public override string ParameterName { get => _name; set => _name = value ?? ""; }
        public override object Value { get; set; }
        public override ParameterDirection Direction { get; set; } = ParameterDirection.Input;
        public override bool IsNullable { get; set; }
        public override int Size { get; set; }
        public override string SourceColumn { get; set; } = "";
        public override bool SourceColumnNullMapping { get; set; }
        public override DataRowVersion SourceVersion { get; set; } = DataRowVersion.Current;
        public new byte Precision { get; set; }
        public new byte Scale { get; set; }
        public string TypeName { get; set; } = "";
        public string UdtTypeName { get; set; } = "";
        public int Offset { get; set; }

        public SqlDbType SqlDbType
        {
            get => _sqlDbType ?? Inferred(Value);
            set => _sqlDbType = value;
        }

        public override DbType DbType
        {
            // Money and SmallMoney give Decimal here, whereas SqlClient gives Currency; the setter
            // likewise turns Currency into Decimal and AnsiString into NVarChar, not Money and
            // VarChar.
            get => SqlDbType switch
            {
                SqlDbType.Int => DbType.Int32, SqlDbType.BigInt => DbType.Int64, SqlDbType.SmallInt => DbType.Int16, SqlDbType.TinyInt => DbType.Byte,
                SqlDbType.Bit => DbType.Boolean, SqlDbType.Money or SqlDbType.SmallMoney or SqlDbType.Decimal => DbType.Decimal,
                SqlDbType.Float => DbType.Double, SqlDbType.Real => DbType.Single, SqlDbType.UniqueIdentifier => DbType.Guid,
                SqlDbType.DateTime or SqlDbType.SmallDateTime or SqlDbType.DateTime2 => DbType.DateTime, SqlDbType.Date => DbType.Date,
                SqlDbType.VarBinary or SqlDbType.Binary or SqlDbType.Image => DbType.Binary, _ => DbType.String,
            };
            set => _sqlDbType = value switch
            {
                DbType.Int32 => SqlDbType.Int, DbType.Int64 => SqlDbType.BigInt, DbType.Int16 => SqlDbType.SmallInt, DbType.Byte => SqlDbType.TinyInt,
                DbType.Boolean => SqlDbType.Bit, DbType.Decimal or DbType.Currency => SqlDbType.Decimal, DbType.Double => SqlDbType.Float,
                DbType.Single => SqlDbType.Real, DbType.Guid => SqlDbType.UniqueIdentifier, DbType.DateTime => SqlDbType.DateTime,
                DbType.DateTime2 => SqlDbType.DateTime2, DbType.Date => SqlDbType.Date, DbType.Binary => SqlDbType.VarBinary, _ => SqlDbType.NVarChar,
            };
        }

        public override void ResetDbType() => _sqlDbType = null;

        /// <summary>
        /// TimeSpan and DateTimeOffset values are inferred as NVarChar here, whereas SqlClient
        /// infers Time and DateTimeOffset.
        /// </summary>
        static SqlDbType Inferred(object value) => value switch
        {
            int => SqlDbType.Int, long => SqlDbType.BigInt, short => SqlDbType.SmallInt, byte => SqlDbType.TinyInt, bool => SqlDbType.Bit,
            decimal => SqlDbType.Decimal, double => SqlDbType.Float, float => SqlDbType.Real, DateTime => SqlDbType.DateTime,
            Guid => SqlDbType.UniqueIdentifier, byte[] => SqlDbType.VarBinary, _ => SqlDbType.NVarChar,
        };

        /// <summary>The parameter for SQLite: named with '@', its value as the stand-in keeps it.</summary>
        internal SqliteParameter ToSqlite()
        {
            var name = _name.StartsWith("@") ? _name : "@" + _name;
            return new SqliteParameter(name, Stored(Value, _sqlDbType));
        }

        internal static object Stored(object value, SqlDbType? type)
        {
            if (value == null || value is DBNull) return DBNull.Value;
            if (value is string s && (type == SqlDbType.DateTime || type == SqlDbType.DateTime2 || type == SqlDbType.SmallDateTime || type == SqlDbType.Date))
                value = SqlServerFunctions.ToDate(s) ?? (object)s;
            switch (value)
            {
                case DateTime d: return SqlServerFunctions.DateText(d);
                case DateTimeOffset o: return SqlServerFunctions.DateText(o.DateTime);
                case bool b: return b ? 1 : 0;
                case Guid g: return g.ToString().ToUpperInvariant();
                case decimal m: return (double)m;
                case TimeSpan t: return t.ToString("c");
                case char c: return c.ToString();
                case Enum e: return Convert.ToInt64(e);
                default: return type == SqlDbType.Bit && value is string text && bool.TryParse(text, out var flag) ? (flag ? 1 : 0) : value;
            }
        }

        public object Clone() => MemberwiseClone();
        public override string ToString() => ParameterName;
    }
}
