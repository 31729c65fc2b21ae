using System;
using System.Data.SqlClient;
using Xunit;
using Xunit.Abstractions;

namespace SqlClient.Tests
{
    public class SmokeTests
    {
        readonly ITestOutputHelper _out;
        public SmokeTests(ITestOutputHelper o) { _out = o; }

        [Fact]
        public void Smoke()
        {
            var cs = SqlFolder.NewDatabase(@"CREATE TABLE [dbo].[Users](
	[UserId] [int] IDENTITY(1,1) NOT NULL,
	[UserName] [nvarchar](50) NULL,
	[Notes] nvarchar(max) NULL,
	[Wage] [money] NULL DEFAULT ((0)),
	[Disabled] [bit] NOT NULL DEFAULT 0,
	[Hired] [datetime] NULL Default GetDate(),
	RowGuid UniqueIdentifier Default NewId(),
 CONSTRAINT [PK_Users] PRIMARY KEY CLUSTERED ([UserId] ASC) WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF) ON [PRIMARY]
) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]
INSERT INTO Users (UserName, Wage) VALUES (N'Ann', 12.5)
INSERT Users (UserName, Disabled) VALUES ('Bob', 1)");
            using var c = new SqlConnection(cs);
            c.Open();
            using var r = new SqlCommand("SELECT TOP 5 * FROM dbo.Users WHERE UserName = 'ann' Or Disabled = 1 ORDER BY UserId", c).ExecuteReader();
            while (r.Read())
                for (int i = 0; i < r.FieldCount; i++) _out.WriteLine(r.GetName(i) + " = " + r[i] + " : " + r[i].GetType().Name + " / " + r.GetDataTypeName(i));
        }
    }
}
