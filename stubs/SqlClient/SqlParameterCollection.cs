// Stands in for System.Data.SqlClient.SqlParameterCollection: the parameters of a SqlCommand.
using System.Collections;
using System.Collections.Generic;
using System.Data.Common;
using System.Linq;

namespace System.Data.SqlClient
{
    public sealed class SqlParameterCollection : DbParameterCollection
    {
        readonly List<SqlParameter> _items = new List<SqlParameter>();

        internal SqlParameterCollection() { }

        public new SqlParameter this[int index] { get => _items[index]; set => _items[index] = value; }
        /// <summary>
        /// A name that is not in the collection gives ArgumentOutOfRangeException from the list in
        /// this stub, unlike SqlClient, which throws IndexOutOfRangeException.
        /// </summary>
        public new SqlParameter this[string parameterName] { get => _items[IndexOf(parameterName)]; set => _items[IndexOf(parameterName)] = value; }

        /// <summary>
        /// This stub accepts null and a parameter already in this or another collection, unlike
        /// SqlClient, which throws for both.
        /// </summary>
        public SqlParameter Add(SqlParameter value) { _items.Add(value); return value; }
        public SqlParameter Add(string parameterName, SqlDbType sqlDbType) => Add(new SqlParameter(parameterName, sqlDbType));
        public SqlParameter Add(string parameterName, SqlDbType sqlDbType, int size) => Add(new SqlParameter(parameterName, sqlDbType, size));
        /// <summary>
        /// A null value becomes DBNull.Value here; SqlClient keeps the null, and running the
        /// command then fails because the parameter was not supplied.
        /// </summary>
        public SqlParameter AddWithValue(string parameterName, object value) => Add(new SqlParameter(parameterName, value ?? DBNull.Value));
        public override int Add(object value) { Add((SqlParameter)value); return _items.Count - 1; }
        public override void AddRange(Array values) { foreach (var v in values) Add(v); }
        public void AddRange(SqlParameter[] values) => _items.AddRange(values);

        public override int Count => _items.Count;
        public override object SyncRoot => ((ICollection)_items).SyncRoot;
        public override void Clear() => _items.Clear();
        public override bool Contains(object value) => _items.Contains(value as SqlParameter);
        public override bool Contains(string value) => IndexOf(value) >= 0;
        public override void CopyTo(Array array, int index) => ((ICollection)_items).CopyTo(array, index);
        public override IEnumerator GetEnumerator() => _items.GetEnumerator();
        public override int IndexOf(object value) => _items.IndexOf(value as SqlParameter);
        public override int IndexOf(string parameterName) => _items.FindIndex(p => Same(p.ParameterName, parameterName));
        public override void Insert(int index, object value) => _items.Insert(index, (SqlParameter)value);
        public override void Remove(object value) => _items.Remove((SqlParameter)value);
        public override void RemoveAt(int index) => _items.RemoveAt(index);
        public override void RemoveAt(string parameterName) => _items.RemoveAt(IndexOf(parameterName));
        protected override DbParameter GetParameter(int index) => _items[index];
        protected override DbParameter GetParameter(string parameterName) => this[parameterName];
        protected override void SetParameter(int index, DbParameter value) => _items[index] = (SqlParameter)value;
        protected override void SetParameter(string parameterName, DbParameter value) => _items[IndexOf(parameterName)] = (SqlParameter)value;

        static bool Same(string a, string b) => string.Equals(a?.TrimStart('@'), b?.TrimStart('@'), StringComparison.OrdinalIgnoreCase);
        internal IEnumerable<SqlParameter> Items => _items.AsEnumerable();
    }
}
