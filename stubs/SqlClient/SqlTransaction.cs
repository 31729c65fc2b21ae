// Stands in for System.Data.SqlClient.SqlTransaction: a SQLite transaction on the connection's
// current database file. Like SQL Server's, its Connection is Nothing once it has ended.
using System.Data.Common;
using Microsoft.Data.Sqlite;

namespace System.Data.SqlClient
{
    public sealed class SqlTransaction : DbTransaction
    {
        SqlConnection _connection;
        readonly IsolationLevel _isolationLevel;

        internal SqlTransaction(SqlConnection connection, SqliteTransaction inner, IsolationLevel isolationLevel)
        {
            _connection = connection;
            Inner = inner;
            _isolationLevel = isolationLevel;
        }

        internal SqliteTransaction Inner { get; private set; }
        /// <summary>Set when USE moved the connection to another file while this transaction was open.</summary>
        internal bool CloseConnectionWhenDone { get; set; }

        public new SqlConnection Connection => _connection;
        protected override DbConnection DbConnection => _connection;
        public override IsolationLevel IsolationLevel => _isolationLevel == IsolationLevel.Unspecified ? IsolationLevel.ReadCommitted : _isolationLevel;

        public override void Commit() { Check(); Inner.Commit(); End(); }
        public override void Rollback() { Check(); Inner.Rollback(); End(); }
        /// <summary>
        /// The name is ignored and the whole transaction rolls back, unlike SqlClient, which rolls
        /// back only to the savepoint or transaction of that name.
        /// </summary>
        public void Rollback(string transactionName) => Rollback();
        public void Save(string savePointName) => Inner.Save(savePointName);

        void Check()
        {
            if (_connection == null) throw new InvalidOperationException("This SqlTransaction has completed; it is no longer usable.");
        }

        void End()
        {
            if (_connection?.CurrentTransaction == this) _connection.CurrentTransaction = null;
            var innerConnection = Inner.Connection;
            Inner.Dispose();
            if (CloseConnectionWhenDone) innerConnection?.Dispose();
            _connection = null;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && _connection != null) { try { Inner.Rollback(); } catch (SqliteException) { } End(); }
            base.Dispose(disposing);
        }
    }
}
