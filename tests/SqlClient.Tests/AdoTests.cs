/*
 * Checks the ADO.NET behaviour that the data code depends on, using System.Data.SqlClient types.
 * It covers creating a database through master, parameter binding and the exact .NET types a
 * reader returns, identity values and rollback, storing bit values, SQL Server error numbers, and
 * the T-SQL functions and catalog queries the code sends. Every test except the factory one runs
 * the Schema script in a fresh database, either through SqlFolder.NewDatabase or through USE on a
 * master connection. No rows are shared between tests.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Threading.Tasks;
using Xunit;

namespace SqlClient.Tests
{
    /// <summary>The ADO.NET behaviours that PosExtensions relies on, run on the SQLite stand-in.</summary>
    public class AdoTests
    {
        /// <summary>
        /// T-SQL table used by every test here except FactoryIsRegisteredForEf6. It gives the
        /// reader checks an identity key, Money, Bit and DateTime defaults, a uniqueidentifier
        /// filled by NewId(), NVarChar(Max) and Time(7).
        /// </summary>
        const string Schema = @"CREATE TABLE Tickets (TicketId Int Identity(1,1) Primary Key, CustomerName NVarChar(50), Subtotal Money,
            Void Bit Default 0, TimeDateStamp DateTime Default GetDate(), RowGuid UniqueIdentifier Default NewId(), Notes NVarChar(Max), Opens Time(7))";

        [Fact]
        public void ScriptRunnerCreatesDatabasesThroughMaster()
        {
            // A random suffix gives a new name on each run, so the first existence check can
            // expect no row.
            var name = "Runner" + Guid.NewGuid().ToString("N").Substring(0, 6);
            using var master = new SqlConnection(SqlFolder.Server);
            master.Open();
            var exists = new SqlCommand("select * from master.dbo.sysdatabases where name=@name", master);
            exists.Parameters.AddWithValue("@name", name);
            using (var r = exists.ExecuteReader()) Assert.False(r.HasRows);
            // Before the database is created, opening a connection that names it fails with
            // SqlException number 4060.
            Assert.Equal(4060, Assert.Throws<SqlException>(() => new SqlConnection(SqlFolder.Server + ";database=" + name).Open()).Number);

            var create = master.CreateCommand();
            // The DB_ID guard makes the script repeatable: the second ExecuteNonQuery finds the
            // database and creates nothing instead of failing.
            create.CommandText = "IF DB_ID(N'" + name + "') IS NULL\nCREATE DATABASE [" + name + "]";
            create.ExecuteNonQuery();
            create.ExecuteNonQuery();
            using (var r = exists.ExecuteReader()) Assert.True(r.HasRows);

            // The runner's batches each run in a transaction: USE moves the connection to the new database.
            foreach (var batch in new[] { "USE [" + name + "]", Schema, "IF NOT EXISTS (SELECT * FROM Tickets)\nBEGIN\nINSERT INTO Tickets (CustomerName) VALUES (N'Ann')\nEND" })
            {
                var tx = master.BeginTransaction();
                var cm = master.CreateCommand();
                cm.Transaction = tx;
                cm.CommandText = batch;
                cm.ExecuteNonQuery();
                tx.Commit();
                // Commit detaches the transaction from its connection. The connection stays open
                // and keeps the database that USE selected for the next batch.
                Assert.Null(tx.Connection);
            }
            // After the loop, master.Database reports the new database rather than master.
            Assert.Equal(name, master.Database);
            // Database names match regardless of case: the lower-cased name in a separate
            // connection string reaches the same database, holding the single row from the guarded
            // insert.
            Assert.Equal("Ann", SqlFolder.Scalar(SqlFolder.Server + ";database=" + name.ToLowerInvariant(), "SELECT CustomerName FROM dbo.Tickets"));
        }

        [Fact]
        public async Task ParametersAndReaderTypes()
        {
            var cs = SqlFolder.NewDatabase(Schema);
            var when = new DateTime(2024, 3, 5, 14, 5, 9, 250);
            using var c = new SqlConnection(cs);
            c.Open();
            // Opens takes a literal time while the other columns are bound parameters. Notes gets
            // DBNull.Value, the ADO.NET way to send NULL.
            var insert = new SqlCommand("Insert Into Tickets (CustomerName, Subtotal, Void, TimeDateStamp, Notes, Opens) Values (@Name, @Subtotal, @Void, @When, @Notes, '04:00:00')", c);
            insert.Parameters.AddWithValue("@Name", "Ann");
            insert.Parameters.AddWithValue("@Subtotal", 12.35m);
            insert.Parameters.AddWithValue("@Void", true);
            insert.Parameters.AddWithValue("@When", when);
            insert.Parameters.AddWithValue("@Notes", DBNull.Value);
            Assert.Equal(1, await insert.ExecuteNonQueryAsync());

            // The row matches although the parameter is 'ANN' and the row holds 'Ann', so text
            // comparison ignores case. The literal has no seconds, so the stored time with 9 s and
            // 250 ms is later.
            var select = new SqlCommand("Select * From Tickets Where CustomerName = @Name And TimeDateStamp > '3/5/2024 14:05' And TicketId = @Id", c);
            select.Parameters.AddWithValue("@Name", "ANN");
            select.Parameters.Add("@Id", SqlDbType.Int).Value = 1;
            using SqlDataReader r = await select.ExecuteReaderAsync();
            Assert.True(await r.ReadAsync());
            // Assert.Equal compares as object here, so each value must come back boxed as the
            // exact .NET type: Int32, Decimal, Boolean, Guid, TimeSpan.
            Assert.Equal(1, r["TicketId"]);
            Assert.Equal(12.35m, r["subtotal"]);
            Assert.Equal(true, r["Void"]);
            // The 250 milliseconds of when survive the round trip.
            Assert.Equal(when, r.GetDateTime(r.GetOrdinal("TimeDateStamp")));
            Assert.IsType<Guid>(r["RowGuid"]);
            Assert.Equal(new TimeSpan(4, 0, 0), r["Opens"]);
            // Opens is not null, so the CASE yields the stored value, still typed as TimeSpan, and
            // the convert branch is not taken.
            Assert.Equal(new TimeSpan(4, 0, 0), new SqlCommand("Select Case When Opens Is Null Then convert(Time, '02:27:16.06', 121) Else Opens End From Tickets", c).ExecuteScalar());
            // A NULL column reads as DBNull.Value, not as null.
            Assert.Equal(DBNull.Value, r["Notes"]);
            Assert.True(r.IsDBNull(r.GetOrdinal("Notes")));
            // Exactly one row matched the filter.
            Assert.False(await r.ReadAsync());
        }

        [Fact]
        public void IdentityAfterInsertAndRollback()
        {
            var cs = SqlFolder.NewDatabase(Schema);
            using var c = new SqlConnection(cs);
            c.Open();
            // SCOPE_IDENTITY after the first insert gives 1. The comparison is by object, so the
            // value must be boxed as Int32.
            Assert.Equal(1, new SqlCommand("SET NOCOUNT ON; Insert Into Tickets (CustomerName) Values ('A'); Select SCOPE_IDENTITY()", c).ExecuteScalar());
            // Two statements with no separator still run as two, and @@IDENTITY returns the second
            // key, 2.
            Assert.Equal(2, new SqlCommand("Insert Into Tickets (CustomerName) Values ('B') Select @@IDENTITY", c).ExecuteScalar());

            var tx = c.BeginTransaction();
            new SqlCommand("Delete From Tickets", c, tx).ExecuteNonQuery();
            tx.Rollback();
            // Rollback also detaches the transaction, and the count of 2 shows the delete was
            // undone.
            Assert.Null(tx.Connection);
            Assert.Equal(2, new SqlCommand("Select Count(*) From Tickets", c).ExecuteScalar());
        }

        [Fact]
        public void BitColumnsKeepOneForAnyNonZeroValue()
        {
            var cs = SqlFolder.NewDatabase(Schema);
            // -1 in the insert, and -1 in the update of row B (which took the default 0), are both
            // stored as 1. So Void = 1 counts both rows.
            SqlFolder.Execute(cs, "Insert Into Tickets (CustomerName, Void) Values ('A', -1); Insert Into Tickets (CustomerName) Values ('B')");
            SqlFolder.Execute(cs, "Update Tickets Set Void = -1 Where CustomerName = 'B'");
            Assert.Equal(2, SqlFolder.Scalar(cs, "Select Count(*) From Tickets Where Void = 1"));
        }

        [Fact]
        public void ErrorsCarrySqlServerNumbers()
        {
            var cs = SqlFolder.NewDatabase(Schema);
            using var c = new SqlConnection(cs);
            c.Open();
            // Querying an unknown table raises number 208, both on the exception and on its first
            // error entry.
            var missing = Assert.Throws<SqlException>(() => new SqlCommand("Select * From NoSuchTable", c).ExecuteReader());
            Assert.Equal(208, missing.Number);
            Assert.Equal(208, missing.Errors[0].Number);
            // The first explicit key 7 is accepted. A second insert with the same key raises 2627,
            // and executing an undefined procedure raises 2812.
            new SqlCommand("Insert Into Tickets (TicketId) Values (7)", c).ExecuteNonQuery();
            Assert.Equal(2627, Assert.Throws<SqlException>(() => new SqlCommand("Insert Into Tickets (TicketId) Values (7)", c).ExecuteNonQuery()).Number);
            Assert.Equal(2812, Assert.Throws<SqlException>(() => new SqlCommand("Exec GetOrders", c).ExecuteNonQuery()).Number);
        }

        [Fact]
        public void FunctionsAndServerQueries()
        {
            var cs = SqlFolder.NewDatabase(Schema);
            using var c = new SqlConnection(cs);
            c.Open();
            // Local helper that runs one statement on the open connection and returns the first
            // column of the first row.
            object Value(string sql) => new SqlCommand(sql, c).ExecuteScalar();
            Assert.Equal(DateTime.Now.Year, Value("Select Year(GetDate())"));
            // DateDiff counts boundaries crossed, not elapsed time: 13:30 to 15:00 gives 90
            // minutes, and two minutes across midnight gives one day.
            Assert.Equal(90, Value("Select DateDiff(minute, '3/5/2024 13:30', '3/5/2024 15:00')"));
            Assert.Equal(1, Value("Select DateDiff(dd, '2024-03-05 23:59', '2024-03-06 00:01')"));
            // DatePart(dw) numbers days from the first day of the week, so three days after a
            // Sunday gives 4.
            Assert.Equal(4, Value("Select DatePart(dw, DateAdd(dd, 3, '2024-03-03'))"));
            // Len ignores trailing spaces, CharIndex is 1-based and matches 'C' with 'c', and Str
            // rounds 12.4 to a whole number right-aligned in 10 characters: eight spaces then 12.
            Assert.Equal(3, Value("Select Len('abc  ')"));
            Assert.Equal("x", Value("Select IsNull(NULL, N'x')"));
            Assert.Equal(3, Value("Select CharIndex('C', 'abcd')"));
            Assert.Equal("        12", Value("Select Str(12.4)"));
            // 'ab' and 'cd' are joined by string + around '-'.
            Assert.Equal("ab-cd", Value("Select Left('abc', 2) + '-' + Right('bcd', 2)"));
            // Server queries the code sends get these answers: engine edition 4, and trace flag
            // 272 reported as one row with Status 1.
            Assert.Equal(4, Value("select cast(serverproperty('EngineEdition') as int)"));
            using (var status = new SqlCommand("DBCC TRACESTATUS (272);", c).ExecuteReader()) { Assert.True(status.Read()); Assert.Equal(1, status["Status"]); }
            // The catalog lists Tickets as the only base table other than sysdiagrams.
            Assert.Equal("Tickets", Value("Select TABLE_NAME FROM information_schema.tables where TABLE_TYPE = 'BASE TABLE' And TABLE_NAME <> 'sysdiagrams'"));
            // sp_rename turns Notes into Remarks. The next CommandText holds three statements: one
            // ALTER adding three columns, a second default for Tip, and a retype of Remarks.
            new SqlCommand("sp_rename 'Tickets.Notes', 'Remarks', 'COLUMN'", c).ExecuteNonQuery();
            new SqlCommand("ALTER TABLE [dbo].[Tickets] ADD Tip Money Default ((0)), Paid Bit Constraint DF_Paid Default (0), Seen DateTime Default (GetDate())\nALTER TABLE [dbo].[Tickets] ADD DEFAULT ((0)) FOR [Tip]\nALTER TABLE Tickets ALTER COLUMN Remarks nvarchar(max)", c).ExecuteNonQuery();
            // A count of four proves both the rename and the three added columns.
            Assert.Equal(4, Value("Select Count(*) From INFORMATION_SCHEMA.COLUMNS Where TABLE_NAME = 'Tickets' And COLUMN_NAME In ('Remarks', 'Tip', 'Paid', 'Seen')"));
        }

        [Fact]
        public void FactoryIsRegisteredForEf6()
        {
            // The invariant name System.Data.SqlClient resolves to the SqlClientFactory singleton,
            // which is how EF6 finds its provider.
            Assert.Same(SqlClientFactory.Instance, DbProviderFactories.GetFactory("System.Data.SqlClient"));
            Assert.IsType<SqlConnection>(SqlClientFactory.Instance.CreateConnection());
            // The builder maps the server, uid and database keywords onto DataSource, UserID and
            // InitialCatalog.
            var b = new SqlConnectionStringBuilder("server=localhost;uid=sa;pwd=secret;database=AmigoPosDB");
            Assert.Equal(("localhost", "AmigoPosDB", "sa"), (b.DataSource, b.InitialCatalog, b.UserID));
        }
    }
}
