// Stands in for System.Data.SqlClient.SqlConnection: a connection to the SQL Server instance,
// which here is one SQLite file per database (SqlServerFiles); the connection string's database
// (Initial Catalog / database, else master) picks the file. USE switches files.
using System.Data.Common;
using System.IO;
using Microsoft.Data.Sqlite;

namespace System.Data.SqlClient
{
    /// <summary>
    /// A connection whose database is a SQLite file, reporting a fixed ServerVersion rather than
    /// the server's own.
    /// </summary>
    public sealed class SqlConnection : DbConnection, ICloneable
    {
        internal const string ProductVersion = "13.0.5026.0";
        string _connectionString = "";
        string _database = "";
        ConnectionState _state = ConnectionState.Closed;

        public SqlConnection() { }
        public SqlConnection(string connectionString) { ConnectionString = connectionString; }

        /// <summary>The SQLite connection of the current database while open.</summary>
        internal SqliteConnection Inner { get; private set; }
        internal SqlTransaction CurrentTransaction { get; set; }
        internal string Folder { get; private set; }

        public override string ConnectionString
        {
            get => _connectionString;
            set { _connectionString = value ?? ""; _database = new SqlConnectionStringBuilder(_connectionString).InitialCatalog; }
        }

        public override string Database => string.IsNullOrEmpty(_database) ? "master" : _database;
        public override string DataSource => new SqlConnectionStringBuilder(_connectionString).DataSource;
        public override string ServerVersion => "13.00.5026";
        public override ConnectionState State => _state;
        public override int ConnectionTimeout => new SqlConnectionStringBuilder(_connectionString).ConnectTimeout;
        /// <summary>
        /// Always the machine name, whereas SqlClient first takes the connection string's
        /// Workstation ID.
        /// </summary>
        public string WorkstationId => Environment.MachineName;
        protected override DbProviderFactory DbProviderFactory => SqlClientFactory.Instance;

        public override void Open()
        {
            if (_state == ConnectionState.Open) throw new InvalidOperationException("The connection was not closed. The connection's current state is open.");
            Folder = SqlServerFiles.Folder;
            Inner = OpenFile(Folder, Database);
            _state = ConnectionState.Open;
            OnStateChange(new StateChangeEventArgs(ConnectionState.Closed, ConnectionState.Open));
        }

        static SqliteConnection OpenFile(string folder, string database)
        {
            var path = SqlServerFiles.PathOf(folder, database);
            bool master = SqlServerFiles.IsMaster(database);
            if (!master && !File.Exists(path))
                throw new SqlException(4060, "Cannot open database \"" + database + "\" requested by the login. The login failed.");
            bool created = !File.Exists(path);
            var inner = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = path, Mode = master ? SqliteOpenMode.ReadWriteCreate : SqliteOpenMode.ReadWrite }.ToString());
            SqlServerFunctions.Register(inner, folder);
            inner.Open();
            if (created) SqlServerCatalog.InitializeFile(inner);
            return inner;
        }

        public override void Close()
        {
            if (_state == ConnectionState.Closed) return;
            CurrentTransaction?.Dispose();
            Inner?.Dispose();
            Inner = null;
            _state = ConnectionState.Closed;
            OnStateChange(new StateChangeEventArgs(ConnectionState.Open, ConnectionState.Closed));
        }

        /// <summary>USE: the current database's file is closed (after its open transaction ends) and the other one opened.</summary>
        public override void ChangeDatabase(string databaseName)
        {
            // On a closed connection the name is only recorded, whereas SqlClient throws
            // InvalidOperationException.
            if (_state != ConnectionState.Open) { _database = databaseName; return; }
            var next = OpenFile(Folder, databaseName);
            if (CurrentTransaction == null) Inner.Dispose(); else CurrentTransaction.CloseConnectionWhenDone = true;
            CurrentTransaction = null;
            Inner = next;
            _database = databaseName;
        }

        public new SqlTransaction BeginTransaction() => BeginTransaction(IsolationLevel.Unspecified);
        public new SqlTransaction BeginTransaction(IsolationLevel iso) => (SqlTransaction)BeginDbTransaction(iso);
        /// <summary>
        /// The name is ignored, whereas SqlClient gives it to the server transaction.
        /// </summary>
        public SqlTransaction BeginTransaction(string transactionName) => BeginTransaction();

        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
        {
            if (_state != ConnectionState.Open) throw new InvalidOperationException("BeginTransaction requires an open and available Connection.");
            if (CurrentTransaction != null) throw new InvalidOperationException("SqlConnection does not support parallel transactions.");
            return CurrentTransaction = new SqlTransaction(this, Inner.BeginTransaction(), isolationLevel);
        }

        public new SqlCommand CreateCommand() => new SqlCommand(null, this);
        protected override DbCommand CreateDbCommand() => CreateCommand();
        public object Clone() => new SqlConnection(_connectionString);

        /// <summary>
        /// Clears every pool, whereas SqlClient clears only the pool of the given connection.
        /// </summary>
        public static void ClearPool(SqlConnection connection) => SqliteConnection.ClearAllPools();
        public static void ClearAllPools() => SqliteConnection.ClearAllPools();

        protected override void Dispose(bool disposing)
        {
            if (disposing) Close();
            base.Dispose(disposing);
        }
    }
}
