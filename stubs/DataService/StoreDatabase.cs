// Stands in for the store's SQL Server database as the data service finds it: when the database
// of the connection string is missing, PosExtensions' own script runner creates it from the
// schema script and the seed data that ship beside PosExtensions (Database/).
using System;
using System.Data.SqlClient;
using System.IO;
using PosExtensions;

namespace DataService
{
    public static class StoreDatabase
    {
        public static void CreateWhenMissing()
        {
            var databaseName = new SqlConnectionStringBuilder(SettingsHelpers.ConnectionString.ConnString()).InitialCatalog;
            var helpers = new SqlServerHelpers();
            if (helpers.SqlDatabaseExists(databaseName)) return;
            var scripts = Path.Combine(AppContext.BaseDirectory, "Database");
            helpers.RunSqlServerScriptNewDb(Path.Combine(scripts, "CreateDatabase.sql"), databaseName, false);
            helpers.RunSqlServerScript(Path.Combine(scripts, "SeedData.sql"), databaseName);
        }
    }
}
