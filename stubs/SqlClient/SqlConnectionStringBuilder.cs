// Stands in for System.Data.SqlClient.SqlConnectionStringBuilder: reads SQL Server connection
// strings (server, database, uid, ...) under their usual names and synonyms.
using System.Collections.Generic;
using System.Data.Common;

namespace System.Data.SqlClient
{
    /// <summary>
    /// Maps keyword synonyms to one canonical name for each value it stores.
    /// </summary>
    public sealed class SqlConnectionStringBuilder : DbConnectionStringBuilder
    {
        static readonly Dictionary<string, string> Synonyms = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            ["server"] = "Data Source", ["address"] = "Data Source", ["addr"] = "Data Source", ["network address"] = "Data Source", ["data source"] = "Data Source",
            ["database"] = "Initial Catalog", ["initial catalog"] = "Initial Catalog",
            ["uid"] = "User ID", ["user"] = "User ID", ["user id"] = "User ID",
            ["pwd"] = "Password", ["password"] = "Password",
            ["trusted_connection"] = "Integrated Security", ["integrated security"] = "Integrated Security",
            ["timeout"] = "Connect Timeout", ["connection timeout"] = "Connect Timeout", ["connect timeout"] = "Connect Timeout",
            ["persistsecurityinfo"] = "Persist Security Info", ["persist security info"] = "Persist Security Info",
            ["app"] = "Application Name", ["application name"] = "Application Name",
            ["extended properties"] = "AttachDbFilename", ["initial file name"] = "AttachDbFilename", ["attachdbfilename"] = "AttachDbFilename",
        };

        public SqlConnectionStringBuilder() { }
        public SqlConnectionStringBuilder(string connectionString) { ConnectionString = connectionString; }

        public override object this[string keyword]
        {
            // Any keyword is accepted: an unknown one reads as empty text and is stored when set,
            // whereas SqlClient throws ArgumentException for a keyword it does not support.
            get => TryGetValue(keyword, out var v) ? v : "";
            set => base[Canonical(keyword)] = value;
        }

        public override bool TryGetValue(string keyword, out object value) => base.TryGetValue(Canonical(keyword), out value);
        public override bool ContainsKey(string keyword) => base.ContainsKey(Canonical(keyword));
        public override bool Remove(string keyword) => base.Remove(Canonical(keyword));

        static string Canonical(string keyword) => Synonyms.TryGetValue(keyword.Trim(), out var c) ? c : keyword.Trim();

        string Text(string key) => Convert.ToString(this[key]);
        bool Flag(string key) => ContainsKey(key) && (Text(key).Equals("true", StringComparison.OrdinalIgnoreCase) || Text(key).Equals("yes", StringComparison.OrdinalIgnoreCase) || Text(key).Equals("sspi", StringComparison.OrdinalIgnoreCase));

        public string DataSource { get => Text("Data Source"); set => this["Data Source"] = value; }
        public string InitialCatalog { get => Text("Initial Catalog"); set => this["Initial Catalog"] = value; }
        public string UserID { get => Text("User ID"); set => this["User ID"] = value; }
        public string Password { get => Text("Password"); set => this["Password"] = value; }
        public string AttachDBFilename { get => Text("AttachDbFilename"); set => this["AttachDbFilename"] = value; }
        public string ApplicationName { get => Text("Application Name"); set => this["Application Name"] = value; }
        public bool IntegratedSecurity { get => Flag("Integrated Security"); set => this["Integrated Security"] = value; }
        public bool PersistSecurityInfo { get => Flag("Persist Security Info"); set => this["Persist Security Info"] = value; }
        public bool Pooling { get => !ContainsKey("Pooling") || Flag("Pooling"); set => this["Pooling"] = value; }
        public bool MultipleActiveResultSets { get => Flag("MultipleActiveResultSets"); set => this["MultipleActiveResultSets"] = value; }
        public bool UserInstance { get => Flag("User Instance"); set => this["User Instance"] = value; }
        public int ConnectTimeout { get => int.TryParse(Text("Connect Timeout"), out var s) ? s : 15; set => this["Connect Timeout"] = value; }
    }
}
