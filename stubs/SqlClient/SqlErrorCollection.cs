// Stands in for System.Data.SqlClient.SqlErrorCollection: the errors of a SqlException.
using System.Collections;
using System.Collections.Generic;

namespace System.Data.SqlClient
{
    /// <summary>
    /// Holds exactly the one error it was given, whereas SqlClient's can carry several from a
    /// batch.
    /// </summary>
    public sealed class SqlErrorCollection : ICollection
    {
        readonly List<SqlError> _errors = new List<SqlError>();

        internal SqlErrorCollection(SqlError error) { _errors.Add(error); }

        public int Count => _errors.Count;
        public SqlError this[int index] => _errors[index];
        bool ICollection.IsSynchronized => false;
        object ICollection.SyncRoot => this;
        public void CopyTo(Array array, int index) => ((ICollection)_errors).CopyTo(array, index);
        public IEnumerator GetEnumerator() => _errors.GetEnumerator();
    }
}
