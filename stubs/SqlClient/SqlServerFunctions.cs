// Stands in for SQL Server's built-in functions that SQLite lacks (GETDATE, NEWID, LEN, DATEADD,
// DATEDIFF, DATEPART, ...): registered on each SQLite connection that SqlConnection opens.
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace System.Data.SqlClient
{
    internal static class SqlServerFunctions
    {
        /// <summary>The text that every date is kept in: sorts and compares as the date does.</summary>
        public static string DateText(DateTime d) => d.ToString("yyyy-MM-dd HH:mm:ss.FFFFFFF", CultureInfo.InvariantCulture).TrimEnd('.');

        public static DateTime? ToDate(object value)
        {
            switch (value)
            {
                case null: case DBNull _: return null;
                case DateTime d: return d;
                case long days: return new DateTime(1900, 1, 1).AddDays(days);
                case double days: return new DateTime(1900, 1, 1).AddDays(days);
                default:
                    var s = System.Convert.ToString(value, CultureInfo.InvariantCulture).Trim();
                    if (DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, out var d2)) return d2;
                    if (DateTime.TryParse(s, CultureInfo.GetCultureInfo("en-US"), DateTimeStyles.None, out d2)) return d2;
                    return null;
            }
        }

        static readonly Regex TimeText = new Regex(@"^\d{2}:\d{2}:\d{2}(\.\d{1,7})?$");

        /// <summary>Whether the text is a time as the stand-in keeps it (hh:mm:ss[.fffffff], as TimeSpan's "c" form).</summary>
        public static bool IsTimeText(string s) => s != null && TimeText.IsMatch(s.Trim());

        public static TimeSpan? ToTime(object value) => value is string s && IsTimeText(s) ? TimeSpan.Parse(s.Trim(), CultureInfo.InvariantCulture) : ToDate(value)?.TimeOfDay;

        public static void Register(SqliteConnection c, string folder)
        {
            // GETDATE, SYSDATETIME and GETUTCDATE give text in the DateText form here, unlike SQL
            // Server, which returns a datetime or datetime2 value.
            c.CreateFunction("getdate", () => DateText(DateTime.Now), false);
            c.CreateFunction("sysdatetime", () => DateText(DateTime.Now), false);
            c.CreateFunction("getutcdate", () => DateText(DateTime.UtcNow), false);
            c.CreateFunction("newid", () => Guid.NewGuid().ToString().ToUpperInvariant(), false);
            c.CreateFunction("len", (string s) => s?.TrimEnd(' ').Length, true);
            c.CreateFunction("tsql_left", (string s, int n) => s?.Substring(0, Math.Min(Math.Max(n, 0), s.Length)), true);
            c.CreateFunction("tsql_right", (string s, int n) => s?.Substring(s.Length - Math.Min(Math.Max(n, 0), s.Length)), true);
            c.CreateFunction("charindex", (string find, string s) => find == null || s == null ? (int?)null : s.IndexOf(find, StringComparison.OrdinalIgnoreCase) + 1, true);
            c.CreateFunction("charindex", (string find, string s, int start) => find == null || s == null ? (int?)null : s.IndexOf(find, Math.Min(Math.Max(start - 1, 0), s.Length), StringComparison.OrdinalIgnoreCase) + 1, true);
            // Any value that is not text or bytes counts as 8 bytes in this stub, so an int gives
            // 8 where SQL Server gives 4, and all text counts 2 bytes a character, even for
            // varchar.
            c.CreateFunction("datalength", (object v) => v is byte[] b ? b.Length : v is string s ? s.Length * 2 : v is null or DBNull ? (int?)null : 8, true);
            c.CreateFunction("space", (int n) => new string(' ', Math.Max(n, 0)), true);
            c.CreateFunction("str", (double? x) => Str(x, 10, 0), true);
            c.CreateFunction("str", (double? x, int length) => Str(x, length, 0), true);
            c.CreateFunction("str", (double? x, int length, int decimals) => Str(x, length, decimals), true);
            c.CreateFunction("year", (object d) => ToDate(d)?.Year, true);
            c.CreateFunction("month", (object d) => ToDate(d)?.Month, true);
            c.CreateFunction("day", (object d) => ToDate(d)?.Day, true);
            c.CreateFunction("datepart", (string part, object d) => DatePart(part, ToDate(d)), true);
            c.CreateFunction("datename", (string part, object d) => DateName(part, ToDate(d)), true);
            c.CreateFunction("dateadd", (string part, double n, object d) => ToDate(d) is DateTime x ? DateText(DateAdd(part, n, x)) : null, true);
            c.CreateFunction("datediff", (string part, object a, object b) => DateDiff(part, ToDate(a), ToDate(b)), true);
            c.CreateFunction("tsql_datetime", (object d) => ToDate(d) is DateTime x ? DateText(x) : null, true);
            c.CreateFunction("tsql_time", (object d) => ToTime(d)?.ToString("c", CultureInfo.InvariantCulture), true);
            c.CreateFunction("tsql_date", (object d) => ToDate(d) is DateTime x ? x.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) : null, true);
            c.CreateFunction("isdate", (object d) => d is string && ToDate(d) != null ? 1 : 0, true);
            c.CreateFunction("isnumeric", (object v) => v is long || v is double || (v is string s && double.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, out _)) ? 1 : 0, true);
            c.CreateFunction("serverproperty", (string name) => ServerProperty(name), true);
            // The id here comes from the name's hash code and is not a stored database id as in
            // SQL Server; with null or an empty name, PathOf looks for master instead.
            c.CreateFunction("db_id", (string name) => File.Exists(SqlServerFiles.PathOf(folder, name)) ? (long?)Math.Abs((long)name.ToLowerInvariant().GetHashCode() % 30000) + 5 : null, false);
        }

        static object ServerProperty(string name)
        {
            switch ((name ?? "").ToLowerInvariant())
            {
                case "productversion": return SqlConnection.ProductVersion;
                // These are fixed values in this stub, not the running server's edition and level
                // as SQL Server reports them.
                case "engineedition": return 4; // Express
                case "edition": return "Express Edition (64-bit)";
                case "productlevel": return "RTM";
                case "servername": case "machinename": return Environment.MachineName;
                default: return null;
            }
        }

        static string Str(double? x, int length, int decimals)
        {
            if (x == null) return null;
            var s = Math.Round(x.Value, Math.Min(decimals, 16), MidpointRounding.AwayFromZero).ToString("F" + Math.Min(decimals, 16), CultureInfo.InvariantCulture);
            return s.Length > length ? new string('*', length) : s.PadLeft(length);
        }

        static string Part(string part)
        {
            switch ((part ?? "").ToLowerInvariant())
            {
                case "year": case "yy": case "yyyy": return "year";
                case "quarter": case "qq": case "q": return "quarter";
                case "month": case "mm": case "m": return "month";
                case "dayofyear": case "dy": case "y": return "dayofyear";
                case "day": case "dd": case "d": return "day";
                case "week": case "wk": case "ww": return "week";
                case "weekday": case "dw": case "w": return "weekday";
                case "hour": case "hh": case "h": return "hour";
                case "minute": case "mi": case "n": return "minute";
                case "second": case "ss": case "s": return "second";
                case "millisecond": case "ms": return "millisecond";
                // iso_week, microsecond, nanosecond and tzoffset are not known to this stub, so
                // they throw ArgumentException here, while SQL Server accepts them and turns down
                // an unknown part when it parses the statement.
                default: throw new ArgumentException("Invalid date part " + part);
            }
        }

        static int? DatePart(string part, DateTime? date)
        {
            if (date is not DateTime d) return null;
            switch (Part(part))
            {
                case "year": return d.Year;
                case "quarter": return (d.Month - 1) / 3 + 1;
                case "month": return d.Month;
                case "dayofyear": return d.DayOfYear;
                case "day": return d.Day;
                case "week": return CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(d, CalendarWeekRule.FirstDay, DayOfWeek.Sunday);
                case "weekday": return (int)d.DayOfWeek + 1; // DATEFIRST 7: Sunday is 1
                case "hour": return d.Hour;
                case "minute": return d.Minute;
                case "second": return d.Second;
                default: return d.Millisecond;
            }
        }

        static string DateName(string part, DateTime? date)
        {
            if (date is not DateTime d) return null;
            var p = Part(part);
            return p == "weekday" ? d.DayOfWeek.ToString() : p == "month" ? CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(d.Month) : DatePart(part, d)?.ToString();
        }

        static DateTime DateAdd(string part, double n, DateTime d)
        {
            int i = (int)n;
            switch (Part(part))
            {
                case "year": return d.AddYears(i);
                case "quarter": return d.AddMonths(3 * i);
                case "month": return d.AddMonths(i);
                case "week": return d.AddDays(7 * i);
                case "hour": return d.AddHours(i);
                case "minute": return d.AddMinutes(i);
                case "second": return d.AddSeconds(i);
                case "millisecond": return d.AddMilliseconds(i);
                default: return d.AddDays(i);
            }
        }

        /// <summary>Like SQL Server, counts the part boundaries crossed, not whole elapsed units.</summary>
        static long? DateDiff(string part, DateTime? from, DateTime? to)
        {
            if (from is not DateTime a || to is not DateTime b) return null;
            switch (Part(part))
            {
                case "year": return b.Year - a.Year;
                case "quarter": return (b.Year - a.Year) * 4 + (b.Month - 1) / 3 - (a.Month - 1) / 3;
                case "month": return (b.Year - a.Year) * 12 + b.Month - a.Month;
                case "week": return (long)Math.Floor((b.Date.AddDays(-(int)b.DayOfWeek) - a.Date.AddDays(-(int)a.DayOfWeek)).TotalDays / 7);
                case "hour": return (long)Math.Floor((Trunc(b, TimeSpan.TicksPerHour) - Trunc(a, TimeSpan.TicksPerHour)).TotalHours);
                case "minute": return (long)Math.Floor((Trunc(b, TimeSpan.TicksPerMinute) - Trunc(a, TimeSpan.TicksPerMinute)).TotalMinutes);
                case "second": return (long)Math.Floor((Trunc(b, TimeSpan.TicksPerSecond) - Trunc(a, TimeSpan.TicksPerSecond)).TotalSeconds);
                case "millisecond": return (long)(b - a).TotalMilliseconds;
                default: return (long)(b.Date - a.Date).TotalDays;
            }
        }

        static DateTime Trunc(DateTime d, long ticks) => new DateTime(d.Ticks - d.Ticks % ticks);
    }
}
