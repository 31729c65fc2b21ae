// Stands in for System.Data.SqlClient.SqlClientFactory: the provider factory that EF6 and
// DbProviderFactories hand out for "System.Data.SqlClient". Registered with DbProviderFactories
// as soon as this assembly loads; the program's start registers it too, before EF6 asks for it.
using System.Data.Common;
using System.Runtime.CompilerServices;

namespace System.Data.SqlClient
{
    public sealed class SqlClientFactory : DbProviderFactory
    {
        public static readonly SqlClientFactory Instance = new SqlClientFactory();

        SqlClientFactory() { }

        [ModuleInitializer]
        internal static void RegisterOnLoad() => DbProviderFactories.RegisterFactory("System.Data.SqlClient", Instance);

        public override DbCommand CreateCommand() => new SqlCommand();
        public override DbConnection CreateConnection() => new SqlConnection();
        public override DbParameter CreateParameter() => new SqlParameter();
        public override DbConnectionStringBuilder CreateConnectionStringBuilder() => new SqlConnectionStringBuilder();
    }
}
