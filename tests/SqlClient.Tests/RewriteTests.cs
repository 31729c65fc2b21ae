/*
 * Tests the translation on its own. TSqlBatch.Parse splits T-SQL text into statements, and
 * TSqlRewriter.Rewrite turns each statement's tokens into SQLite text. The cases cover plain
 * queries, schema scripts and EF6-style statements. Each compares the exact output once whitespace
 * is collapsed, so a change in spacing or token order anywhere in the rewriter shows up here.
 */
using System.Data.SqlClient.TSql;
using System.Linq;
using System.Text.RegularExpressions;
using Xunit;

namespace SqlClient.Tests
{
    /// <summary>The T-SQL that the code, the schema script and EF6 send, and the SQLite it becomes.</summary>
    public class RewriteTests
    {
        /// <summary>
        /// Rewrites each parsed statement, joins the results with "; " and collapses whitespace
        /// runs to one space, so expected strings don't depend on line breaks or indentation. For
        /// example, the EF6 INSERT and SELECT on two lines come out as one line split by "; ".
        /// </summary>
        static string Rewrite(string sql) => Regex.Replace(string.Join("; ", TSqlBatch.Parse(sql).Select(s => TSqlRewriter.Rewrite(s.Tokens))), @"\s+", " ").Trim();

        /// <summary>
        /// Worked cases: TOP inside a subquery puts LIMIT inside its parentheses, and OFFSET 10
        /// FETCH NEXT 5 becomes LIMIT 5 OFFSET 10. A month/day/year literal becomes ISO form with
        /// seconds. + turns into || only next to a string literal, so a + b stays. An UPDATE with
        /// FROM becomes a rowid IN subquery. A join whose ON clauses both come last gains
        /// parentheses, while the flat form is left as is.
        /// </summary>
        [Theory]
        // TOP, OFFSET/FETCH
        [InlineData("Select Top 1 * From ForeignLanguages Where Upper(EnglishText) = @t Order By Id", "Select * From ForeignLanguages Where Upper(EnglishText) = @t Order By Id LIMIT 1")]
        [InlineData("Select Top (@RecordsToReturn) * From CallerIdEntries Order By LogId Desc", "Select * From CallerIdEntries Order By LogId Desc LIMIT @RecordsToReturn")]
        [InlineData("SELECT a, (SELECT TOP (1) b FROM t2 ORDER BY b) AS x FROM t1", "SELECT a, (SELECT b FROM t2 ORDER BY b LIMIT 1 ) AS x FROM t1")]
        [InlineData("SELECT x FROM t ORDER BY x OFFSET 10 ROWS FETCH NEXT 5 ROWS ONLY", "SELECT x FROM t ORDER BY x LIMIT 5 OFFSET 10")]
        // names, literals, table options
        [InlineData("select * from master.dbo.sysdatabases where name=@name", "select * from sysdatabases where name=@name")]
        [InlineData("SELECT [Extent1].[Id] FROM [WelsanexPos].[dbo].[Users] AS [Extent1] WITH (NOLOCK)", "SELECT [Extent1].[Id] FROM [Users] AS [Extent1]")]
        [InlineData("Insert Into CustomerTypes (Description) Values (N'VIP')", "Insert Into CustomerTypes (Description) Values ('VIP')")]
        [InlineData("Select * From Tickets Where TimeDateStamp > '3/5/2024 9:07'", "Select * From Tickets Where TimeDateStamp > '2024-03-05 09:07:00'")]
        [InlineData("Select * From Tickets Where TimeDateStamp Between '2024-03-05' And '2024-03-05T23:59:59.5'", "Select * From Tickets Where TimeDateStamp Between '2024-03-05 00:00:00' And '2024-03-05 23:59:59.5'")]
        [InlineData("Select * From EmployeeMessages Where RecipientId = 1Order By Id", "Select * From EmployeeMessages Where RecipientId = 1 Order By Id")]
        [InlineData("Select TABLE_NAME FROM information_schema.tables", "Select TABLE_NAME FROM information_schema_tables")]
        // functions
        [InlineData("SELECT DATEDIFF(minute, StartTime, EndTime), DatePart(dw, d), dateadd(dd,-720,getdate()) FROM t", "SELECT DATEDIFF('minute', StartTime, EndTime), DatePart('dw', d), dateadd('dd',-720,getdate()) FROM t")]
        [InlineData("Select IsNull(Price, 0), Left(Street,25), Right(s, 2) From t", "Select ifnull(Price, 0), tsql_left(Street,25), tsql_right(s, 2) From t")]
        [InlineData("Update t Set Price = CONVERT(DECIMAL(10,2),Price*2), d = CAST(x As DateTime), e = Cast(y As Date), f = convert(Time, '02:27:16.06', 121)", "Update t Set Price = CAST(Price*2 AS DECIMAL(10,2)), d = tsql_datetime(x), e = tsql_date(y), f = tsql_time('02:27:16.06')")]
        [InlineData("SELECT datepart(\"ww\", [d]), DateDiff(\"mi\", a, b) FROM t", "SELECT datepart('ww', [d]), DateDiff('mi', a, b) FROM t")]
        [InlineData("SELECT str(DATEPART(mm, d)) + N'-' + lTrim(str(n)) AS Day, a + b FROM t", "SELECT str(DATEPART('mm', d)) || '-' || lTrim(str(n)) AS Day, a + b FROM t")]
        [InlineData("SELECT cast(serverproperty('EngineEdition') as int), SCOPE_IDENTITY(), @@IDENTITY", "SELECT cast(serverproperty('EngineEdition') as int), last_insert_rowid(), last_insert_rowid()")]
        // statements
        [InlineData("INSERT [dbo].[Shifts]([Name]) VALUES (@0)\nSELECT [Id] FROM [dbo].[Shifts] WHERE @@ROWCOUNT > 0 AND [Id] = scope_identity()", "INSERT INTO [Shifts]([Name]) VALUES (@0); SELECT [Id] FROM [Shifts] WHERE changes() > 0 AND [Id] = last_insert_rowid()")]
        [InlineData("DELETE [dbo].[Shifts] WHERE ([Id] = @0)", "DELETE FROM [Shifts] WHERE ([Id] = @0)")]
        [InlineData("UPDATE Tickets Set Tickets.Settled = 1, Void = 0 Where Tickets.TicketId = 1", "UPDATE Tickets Set Settled = 1, Void = 0 Where Tickets.TicketId = 1")]
        [InlineData("Update Deliveries Set Archived = 1 From Deliveries INNER JOIN Tickets On Deliveries.TicketId = Tickets.TicketId Where (Tickets.DeliveryStatus = 2)",
            "Update Deliveries Set Archived = 1 WHERE rowid IN (SELECT Deliveries.rowid From Deliveries INNER JOIN Tickets On Deliveries.TicketId = Tickets.TicketId Where (Tickets.DeliveryStatus = 2))")]
        [InlineData("SELECT * FROM A INNER JOIN B INNER JOIN C ON B.c = C.c ON A.b = B.b", "SELECT * FROM A INNER JOIN (B INNER JOIN C ON B.c = C.c ) ON A.b = B.b")]
        [InlineData("SELECT * FROM A INNER JOIN B ON A.b = B.b INNER JOIN C ON B.c = C.c", "SELECT * FROM A INNER JOIN B ON A.b = B.b INNER JOIN C ON B.c = C.c")]
        public void Rewrites(string tsql, string sqlite) => Assert.Equal(sqlite, Rewrite(tsql));

        [Fact]
        public void CreateTableBecomesSqlite()
        {
            // The primary key constraint merges into the IDENTITY column as INTEGER PRIMARY KEY
            // AUTOINCREMENT. The dbo prefix, filegroups, ROWGUIDCOL and WITH options are dropped,
            // (max) disappears, and the GetDate() default is wrapped in parentheses. Text and
            // uniqueidentifier columns gain COLLATE NOCASE, so comparisons on them ignore case,
            // while Hired keeps none.
            var sql = Rewrite(@"CREATE TABLE [dbo].[Users](
	[UserId] [int] IDENTITY(1,1) NOT NULL,
	[UserName] [nvarchar](50) NULL,
	[Notes] nvarchar(max),
	[Hired] DateTime Default GetDate(),
	RowGuid UniqueIdentifier ROWGUIDCOL Not Null Default (NewId()),
 CONSTRAINT [PK_Users] PRIMARY KEY CLUSTERED ([UserId] ASC) WITH (PAD_INDEX = OFF) ON [PRIMARY]
) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]");
            Assert.Equal("CREATE TABLE [Users]( [UserId] INTEGER PRIMARY KEY AUTOINCREMENT, [UserName] nvarchar(50) NULL COLLATE NOCASE, [Notes] nvarchar COLLATE NOCASE, [Hired] DateTime Default (GetDate()), RowGuid UniqueIdentifier Not Null Default (NewId()) COLLATE NOCASE)", sql);
        }

        [Fact]
        public void BatchSplitsStatementsAndIfBlocks()
        {
            // GO separates statements without becoming one. BEGIN/END groups the IF branch, and
            // the END that closes the CASE inside the UPDATE does not close that block.
            var batch = TSqlBatch.Parse("SET NOCOUNT ON\nIF NOT EXISTS (SELECT * FROM t WHERE a = 1)\nBEGIN\n INSERT INTO t (a) VALUES (1)\n UPDATE t SET b = CASE WHEN a = 1 THEN 2 ELSE 3 END\nEND\nELSE DELETE FROM t\nGO\nSELECT 1");
            // Three top-level statements result: SET, the whole IF with its ELSE, and the SELECT
            // after GO.
            Assert.Equal(new[] { "SET", "IF", "SELECT" }, batch.Select(s => s.FirstWord));
            var ifBlock = Assert.IsType<IfStatement>(batch[1]);
            Assert.Equal(new[] { "INSERT", "UPDATE" }, ifBlock.Then.Select(s => s.FirstWord));
            // An ELSE without BEGIN takes exactly one statement.
            Assert.Equal("DELETE", Assert.Single(ifBlock.Else).FirstWord);
        }
    }
}
