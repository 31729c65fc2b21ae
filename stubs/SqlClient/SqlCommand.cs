// Stands in for System.Data.SqlClient.SqlCommand: a T-SQL batch, run on the connection's SQLite
// file after SqlServerBatch has done the SQL Server parts and rewritten the rest.
using System.ComponentModel;
using System.Data.Common;
using System.Threading;
using System.Threading.Tasks;
using Microsoft.Data.Sqlite;

namespace System.Data.SqlClient
{
    /// <summary>
    /// Runs its batch through SqlServerBatch and a SQLite command on the connection's open file.
    /// </summary>
    public sealed class SqlCommand : DbCommand, ICloneable
    {
        SqlConnection _connection;
        SqlTransaction _transaction;

        public SqlCommand() { }
        public SqlCommand(string cmdText) { CommandText = cmdText; }
        public SqlCommand(string cmdText, SqlConnection connection) { CommandText = cmdText; _connection = connection; }
        public SqlCommand(string cmdText, SqlConnection connection, SqlTransaction transaction) : this(cmdText, connection) { _transaction = transaction; }

        public override string CommandText { get; set; } = "";
        public override int CommandTimeout { get; set; } = 30;
        public override CommandType CommandType { get; set; } = CommandType.Text;
        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get; set; }
        public new SqlParameterCollection Parameters { get; } = new SqlParameterCollection();
        public new SqlConnection Connection { get => _connection; set => _connection = value; }
        public new SqlTransaction Transaction { get => _transaction; set => _transaction = value; }
        protected override DbConnection DbConnection { get => _connection; set => _connection = (SqlConnection)value; }
        protected override DbTransaction DbTransaction { get => _transaction; set => _transaction = (SqlTransaction)value; }
        protected override DbParameterCollection DbParameterCollection => Parameters;

        /// <summary>
        /// Cancel and Prepare do nothing here, whereas SqlClient asks the server to cancel or to
        /// prepare the command.
        /// </summary>
        public override void Cancel() { }
        public override void Prepare() { }
        public new SqlParameter CreateParameter() => new SqlParameter();
        protected override DbParameter CreateDbParameter() => CreateParameter();
        public object Clone() { var c = new SqlCommand(CommandText, _connection, _transaction) { CommandType = CommandType, CommandTimeout = CommandTimeout }; foreach (var p in Parameters.Items) c.Parameters.Add((SqlParameter)p.Clone()); return c; }

        /// <summary>A SQLite command on the connection's current file, in its open transaction, with these parameters.</summary>
        internal SqliteCommand CreateInner(string sql)
        {
            var cmd = _connection.Inner.CreateCommand();
            cmd.CommandText = sql;
            cmd.CommandTimeout = CommandTimeout;
            // The command's own Transaction is not used: the connection's open transaction is
            // taken instead, whereas SqlClient throws when a connection with a pending transaction
            // runs a command that was not given it.
            cmd.Transaction = _connection.CurrentTransaction?.Inner;
            foreach (var p in Parameters.Items) cmd.Parameters.Add(p.ToSqlite());
            return cmd;
        }

        void CheckOpen()
        {
            // Both messages name ExecuteReader even for ExecuteNonQuery, whereas SqlClient names
            // the calling method.
            if (_connection == null) throw new InvalidOperationException("ExecuteReader: Connection property has not been initialized.");
            if (_connection.State != ConnectionState.Open) throw new InvalidOperationException("ExecuteReader requires an open and available Connection. The connection's current state is closed.");
        }

        public override int ExecuteNonQuery()
        {
            CheckOpen();
            var (sql, affected) = SqlServerBatch.Prepare(this);
            if (sql == null) return affected;
            using var cmd = CreateInner(sql);
            int n = (int)SqlServerBatch.Run(cmd, c => c.ExecuteNonQuery());
            return affected < 0 ? n : affected + n;
        }

        public override object ExecuteScalar()
        {
            using var reader = ExecuteReader();
            return reader.Read() && reader.FieldCount > 0 ? reader.GetValue(0) : null;
        }

        public new SqlDataReader ExecuteReader() => ExecuteReader(CommandBehavior.Default);
        public new SqlDataReader ExecuteReader(CommandBehavior behavior)
        {
            CheckOpen();
            var (sql, affected) = SqlServerBatch.Prepare(this);
            if (sql == null) return new SqlDataReader(null, null, affected, behavior, _connection);
            var cmd = CreateInner(sql);
            var inner = (SqliteDataReader)SqlServerBatch.Run(cmd, c => c.ExecuteReader());
            return new SqlDataReader(inner, cmd, affected, behavior, _connection);
        }

        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) => ExecuteReader(behavior);

        public new Task<SqlDataReader> ExecuteReaderAsync() => ExecuteReaderAsync(CommandBehavior.Default, CancellationToken.None);
        public new Task<SqlDataReader> ExecuteReaderAsync(CancellationToken cancellationToken) => ExecuteReaderAsync(CommandBehavior.Default, cancellationToken);
        public new Task<SqlDataReader> ExecuteReaderAsync(CommandBehavior behavior) => ExecuteReaderAsync(behavior, CancellationToken.None);
        public new Task<SqlDataReader> ExecuteReaderAsync(CommandBehavior behavior, CancellationToken cancellationToken)
        {
            // Runs synchronously and ignores the token, unlike SqlClient, which runs
            // asynchronously and can be cancelled.
            try { return Task.FromResult(ExecuteReader(behavior)); }
            catch (Exception ex) { return Task.FromException<SqlDataReader>(ex); }
        }

        protected override Task<DbDataReader> ExecuteDbDataReaderAsync(CommandBehavior behavior, CancellationToken cancellationToken)
        {
            try { return Task.FromResult<DbDataReader>(ExecuteReader(behavior)); }
            catch (Exception ex) { return Task.FromException<DbDataReader>(ex); }
        }
    }
}
