// Stands in for SQL Server's catalog: INFORMATION_SCHEMA.TABLES/COLUMNS, sys.tables/columns/
// objects and master's sysdatabases / sys.databases, as temporary SQLite views and a table over
// the SQLite schema and the folder of database files.
using Microsoft.Data.Sqlite;

namespace System.Data.SqlClient
{
    internal static class SqlServerCatalog
    {
        const string Views = @"
CREATE TEMP VIEW IF NOT EXISTS information_schema_tables AS
  SELECT NULL AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, CASE type WHEN 'view' THEN 'VIEW' ELSE 'BASE TABLE' END AS TABLE_TYPE
  FROM main.sqlite_master WHERE type IN ('table', 'view') AND name NOT LIKE 'sqlite_%';
CREATE TEMP VIEW IF NOT EXISTS information_schema_columns AS
  SELECT NULL AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, m.name AS TABLE_NAME, p.name AS COLUMN_NAME, p.cid + 1 AS ORDINAL_POSITION,
         p.dflt_value AS COLUMN_DEFAULT, CASE p.""notnull"" WHEN 0 THEN 'YES' ELSE 'NO' END AS IS_NULLABLE,
         lower(CASE WHEN instr(p.type, '(') > 0 THEN substr(p.type, 1, instr(p.type, '(') - 1) ELSE p.type END) AS DATA_TYPE,
         CASE WHEN instr(p.type, '(') > 0 THEN CAST(substr(p.type, instr(p.type, '(') + 1) AS INTEGER) END AS CHARACTER_MAXIMUM_LENGTH
  FROM main.sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type = 'table' AND m.name NOT LIKE 'sqlite_%';
CREATE TEMP VIEW IF NOT EXISTS sys_tables AS
  SELECT name, rowid AS object_id, 'U' AS type, 'USER_TABLE' AS type_desc FROM main.sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite_%';
CREATE TEMP VIEW IF NOT EXISTS sys_objects AS
  SELECT name, rowid AS object_id, 0 AS parent_object_id, CASE type WHEN 'view' THEN 'V' ELSE 'U' END AS type,
         CASE type WHEN 'view' THEN 'VIEW' ELSE 'USER_TABLE' END AS type_desc FROM main.sqlite_master WHERE type IN ('table', 'view') AND name NOT LIKE 'sqlite_%';
CREATE TEMP VIEW IF NOT EXISTS sys_columns AS
  SELECT m.rowid AS object_id, p.name AS name, p.cid + 1 AS column_id, 1 - p.""notnull"" AS is_nullable
  FROM main.sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type = 'table';
CREATE TEMP TABLE IF NOT EXISTS sysdatabases (name TEXT COLLATE NOCASE, dbid INTEGER);";

        /// <summary>A new database file: write-ahead log, so that readers and a writer can work at once.</summary>
        public static void InitializeFile(SqliteConnection c)
        {
            using var cmd = c.CreateCommand();
            cmd.CommandText = "PRAGMA journal_mode = WAL;";
            cmd.ExecuteNonQuery();
        }

        /// <summary>Creates the catalog views on the connection (unless there already), before a statement that reads them.</summary>
        public static void Ensure(SqlConnection connection, string sql)
        {
            if (!(sql.Contains("information_schema_") || sql.Contains("sys_") || sql.Contains("sysdatabases"))) return;
            using var cmd = connection.Inner.CreateCommand();
            cmd.Transaction = connection.CurrentTransaction?.Inner;
            cmd.CommandText = "SELECT 1 FROM temp.sqlite_master WHERE name = 'sysdatabases'";
            if (cmd.ExecuteScalar() != null) return;
            cmd.CommandText = Views;
            cmd.ExecuteNonQuery();
        }

        /// <summary>Fills sysdatabases from the database files before a statement that reads it.</summary>
        public static void RefreshDatabases(SqlConnection connection)
        {
            using var cmd = connection.Inner.CreateCommand();
            cmd.Transaction = connection.CurrentTransaction?.Inner;
            cmd.CommandText = "DELETE FROM temp.sysdatabases";
            cmd.ExecuteNonQuery();
            cmd.CommandText = "INSERT INTO temp.sysdatabases (name, dbid) VALUES (@name, @id)";
            int id = 0;
            foreach (var name in SqlServerFiles.Names(connection.Folder))
            {
                cmd.Parameters.Clear();
                cmd.Parameters.AddWithValue("@name", name);
                cmd.Parameters.AddWithValue("@id", ++id);
                cmd.ExecuteNonQuery();
            }
        }
    }
}
