/*
 * Maps one entity onto a Shifts table created with plain SQL. One context adds two rows; a second
 * context reads, filters, pages, runs raw SQL and updates. A plain ADO.NET query then checks the
 * saved value outside EF. Because the second context only sees what the first one saved, the reads
 * test real round trips rather than EF's tracked objects.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Linq;
using Xunit;

namespace SqlClient.Tests
{
    /// <summary>EF6's SQL Server provider through the stand-in, as AppDBContext uses it.</summary>
    public class EntityFrameworkTests
    {
        [Table("Shifts")]
        public class Shift
        {
            [Key] public int ShiftId { get; set; }
            public string Name { get; set; }
            public DateTime? StartTime { get; set; }
            public decimal? Pay { get; set; }
            public bool Active { get; set; }
        }

        public class ShiftContext : DbContext
        {
            /// <summary>
            /// A null initializer stops EF from creating or checking the database, so the context
            /// uses the table that NewDatabase already made.
            /// </summary>
            public ShiftContext(string cs) : base(cs) { Database.SetInitializer<ShiftContext>(null); }
            public DbSet<Shift> Shifts { get; set; }
        }

        [Fact]
        public void SavesAndQueries()
        {
            var cs = SqlFolder.NewDatabase("CREATE TABLE Shifts (ShiftId Int Identity Primary Key, Name NVarChar(50), StartTime DateTime, Pay Money, Active Bit Default 0)");
            var start = new DateTime(2024, 3, 5, 14, 5, 0);
            using (var db = new ShiftContext(cs))
            {
                db.Shifts.Add(new Shift { Name = "Lunch", StartTime = start, Pay = 12.25m, Active = true });
                var dinner = new Shift { Name = "Dinner", StartTime = start.AddHours(4), Pay = 14m };
                db.Shifts.Add(dinner);
                db.SaveChanges();
                // SaveChanges reads back each insert's identity in order: Lunch gets 1 and Dinner
                // gets 2.
                Assert.Equal(2, dinner.ShiftId);
            }
            using (var db = new ShiftContext(cs))
            {
                // A captured local becomes a query parameter, and "lunch" still finds "Lunch"
                // because text comparison ignores case.
                var name = "lunch";
                var lunch = db.Shifts.FirstOrDefault(s => s.Name == name);
                Assert.Equal(start, lunch.StartTime);
                Assert.Equal(12.25m, lunch.Pay);
                Assert.True(lunch.Active);
                // Only Dinner starts later and is not Active.
                Assert.Equal(1, db.Shifts.Count(s => s.StartTime > start && !s.Active));
                Assert.Equal("Dinner", db.Shifts.OrderBy(s => s.ShiftId).Skip(1).Take(1).Single().Name);
                Assert.Equal(new[] { "Dinner" }, db.Shifts.Where(s => s.Name.Contains("inn")).Select(s => s.Name).ToArray());
                // There is no ShiftId 9, so DefaultIfEmpty yields 0m.
                Assert.Equal(0m, db.Shifts.Where(s => s.ShiftId == 9).Select(s => s.Pay ?? 0m).DefaultIfEmpty(0m).FirstOrDefaultAsync().Result);
                // Both rows pay more than 1, so the command reports two rows changed.
                Assert.Equal(2, db.Database.ExecuteSqlCommandAsync("Update Shifts Set Active = {0} Where Pay > {1}", true, 1m).Result);
                Assert.Equal(new[] { 2, 1 }, db.Database.SqlQuery<int>("Select ShiftId From Shifts Order By ShiftId Desc").ToArray());
                // The tracked lunch entity is written by the next SaveChanges, and the final check
                // reads it back through a separate connection.
                lunch.Pay = 13m;
                db.SaveChanges();
            }
            Assert.Equal(13m, SqlFolder.Scalar(cs, "Select Pay From Shifts Where ShiftId = 1"));
        }
    }
}
