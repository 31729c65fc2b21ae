/*
 * Drives the time clock pages through the built host, run as a separate process. Results are
 * checked in three places: the screen text from the login on, the user's time sheet as the data
 * service reports it, and the files the printer writes. Each test first ends any open shift of
 * user 2 through SamsShift, which can also start a new one a set number of minutes ago, so the
 * clock state does not carry over between tests. Location settings a run depends on are switched
 * on through SQL before that run.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using DataService.Tests;
using Xunit;

namespace AndroidHost.Tests
{
    /// <summary>
    /// The time clock jobs from the program's start: the app runs in its host on a typed script (as
    /// OrderStartTests.RunAt, logged in with the PIN given), against one data service over a fresh
    /// store database. Sam Server (5678) has two jobs to clock in as; Dee Dishwasher (2468) is
    /// time-clock only.
    /// </summary>
    public class TimeClockTests : IClassFixture<RunningDataService>
    {
        readonly RunningDataService service;
        readonly int port;

        public TimeClockTests(RunningDataService service)
        {
            this.service = service;
            port = new Uri(service.BaseAddress).Port;
        }

        /// <summary>Runs the host on the script after logging in with the PIN; returns what it printed from the login's OK on.</summary>
        internal static string RunAs(int port, string pin, string script)
        {
            // The preferences file names this fixture's data service port and is deleted after the
            // run.
            var preferences = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".json");
            File.WriteAllText(preferences, $"{{\"DataServiceIp\":\"127.0.0.1\",\"DataServicePort\":\"{port}\"}}");
            // The host dll beside the tests runs as its own process; it reads commands on standard
            // input and writes the screen to standard output.
            var start = new ProcessStartInfo("dotnet", Path.Combine(AppContext.BaseDirectory, "AndroidHost.dll"))
            {
                RedirectStandardInput = true, RedirectStandardOutput = true, UseShellExecute = false
            };
            start.Environment["WELSANEX_PREFERENCES"] = preferences;
            using var host = Process.Start(start);
            // Reading starts before anything is written, so the host cannot stall on a full output
            // pipe while input is still being sent.
            var screen = host.StandardOutput.ReadToEndAsync();
            // After a wait for start-up, each PIN digit is tapped and then OK; quit ends the
            // script.
            host.StandardInput.Write("wait 4000\n" + string.Concat(pin.Select(d => "tap " + d + "\n")) + "tap OK\nwait 2500\n" + script + "quit\n");
            host.StandardInput.Close();
            // A host still running after two minutes is killed together with its child processes.
            if (!host.WaitForExit(120000)) host.Kill(true);
            File.Delete(preferences);
            // Cuts at the first echo of tap OK, the login, leaving the start-up screens out.
            return screen.Result.Substring(screen.Result.IndexOf("> tap OK"));
        }

        /// <summary>Sam's open shift, if any, ends; with minutesAgo, a new one at 12.00 an hour starts that long ago.</summary>
        void SamsShift(int minutesAgo = 0)
        {
            service.Client.SQLExecute("UPDATE TimeSheet SET ShiftEnd = GETDATE(), IsClockedOut = 1 WHERE UserId = 2 AND IsClockedOut = 0").Wait();
            if (minutesAgo > 0)
                Assert.Equal(1, service.Client.SQLExecute("INSERT INTO TimeSheet (UserId, ShiftStart, PermissionId, PayType, HourlyPay, Archived, IsClockedOut) VALUES (2, DATEADD(minute, -" + minutesAgo + ", GETDATE()), 2, 0, 12, 0, 0)").Result);
        }

        /// <summary>The printed documents of this name (as the printer stand-in writes them).</summary>
        string[] Printed(string document) => Directory.GetFiles(Path.Combine(service.Folder, "Printers"), "*_" + document + "_*");

        [Fact]
        public void J1_ClockInWithAChosenJobAndCashDrawerPrintsItsSlipAndATimeClockOnlyUserIsSentToTheTimeClockAndLoggedOutByBack()
        {
            SamsShift();
            Assert.Equal(1, service.Client.SQLExecute("UPDATE LocationSettingsBoolean SET SettingValue = 1 WHERE SettingKey = 'PrintClockInConfirmation'").Result);
            // Clocks in with job #6 and cash drawer #4. Then BACK and #1 lead to a second login
            // with PIN 2468, the time-clock-only user.
            var screen = RunAs(port, "5678", "tap TIME CLOCK\nwait 2000\ntap CLOCKIN\nwait 1500\ntap #6\nwait 2500\ntap CASH DRAWERS\nwait 1000\ntap #4\nwait 1500\n"
                + "tap BACK\nwait 1000\ntap #1\nwait 1000\ntap 2\ntap 4\ntap 6\ntap 8\ntap OK\nwait 2500\ntap BACK\nwait 1500\n");
            Assert.Contains("=== JOB TYPE ===", screen);
            Assert.Contains("CASHDRAWER 2 INUSE", screen);
            var sheet = service.Client.UserTimeClockStatus(2).Result;
            Assert.False(sheet.IsClockedOut.Value);
            Assert.Equal(12.0, sheet.HourlyPay.Value);
            Assert.Equal(2, sheet.CashDrawerId.Value);
            // LastIndexOf finds the second login's OK, so this part belongs to the time-clock-only
            // user.
            var dee = screen.Substring(screen.LastIndexOf("> tap OK"));
            Assert.Contains("=== TIME CLOCK ===", dee);
            Assert.Contains("Dee Dishwasher", dee);
            // Back from that user's time clock returns to the PIN login; the pattern accepts the
            // words with or without a space.
            Assert.Matches("PIN ?LOGIN", dee.Substring(dee.IndexOf("> tap BACK")));
            Assert.Contains("Sam Server", File.ReadAllText(Assert.Single(Printed("Clock-In"))));
        }

        [Fact]
        public void J2_ClockOutWithACashTipDeclarationRecordsTheHoursTipsAndLaborCostAndPrintsItsSlip()
        {
            SamsShift(150);
            Assert.Equal(1, service.Client.SQLExecute("UPDATE LocationSettingsBoolean SET SettingValue = 1 WHERE SettingKey = 'PrintClockOutConfirmation'").Result);
            // Field 3 takes 25 as the cash tips, and #4 confirms the clock-out.
            var screen = RunAs(port, "5678", "tap TIME CLOCK\nwait 2000\ntap CLOCKOUT\nwait 1500\ntype 3 25\ntap #4\nwait 3000\n");
            Assert.Contains("=== GRATUITIES ===", screen);
            var sheet = service.Client.UserTimeClockStatus(2).Result;
            Assert.True(sheet.IsClockedOut.Value);
            Assert.Equal(25.0, sheet.GratuitiesCash.Value);
            // Hours as the code counts them: whole minutes worked, at 12.00 an hour.
            var minutes = (int)(sheet.ShiftEnd.Value - sheet.ShiftStart.Value).TotalMinutes;
            // Two minutes of slack cover the time the host takes before clocking out.
            Assert.InRange(minutes, 150, 152);
            // For 150 minutes this is 12.0 × 150 / 60 = 30.00.
            Assert.Equal(Math.Round(12.0 * minutes / 60.0, 2), sheet.LaborCost.Value, 2);
            Assert.Contains("CLOCKEDOUT", File.ReadAllText(Assert.Single(Printed("TIME-CARD"))));
        }

        [Fact]
        public void J3_ABreakStartsAndEndsAndAnOpenBreakRefusesTheClockOut()
        {
            SamsShift(60);
            var screen = RunAs(port, "5678", "tap TIME CLOCK\nwait 2000\ntap START BREAK\nwait 1500\ntap CLOCKOUT\nwait 1500\ntap END BREAK\nwait 1500\nshow\n");
            Assert.Contains("Break started", screen);
            Assert.Contains("You have an open break", screen);
            Assert.Contains("Break ended", screen);
            var sheet = service.Client.UserTimeClockStatus(2).Result;
            Assert.False(sheet.IsClockedOut.Value);
            var taken = Assert.Single(sheet.TimeSheetBreaks);
            Assert.True(taken.BreakEnd.Value >= taken.BreakStart.Value);
            // Once the break has ended, the page offers START BREAK again.
            Assert.Contains("START BREAK", screen.Substring(screen.LastIndexOf("> show")));
        }

        [Fact]
        public void J4_TimeCardScheduleAndLiabilityReportsShowTheDataAndTheTimeCardPrints()
        {
            SamsShift();
            // A closed three-hour shift at 9 an hour, ending 20 minutes ago, which the time card
            // shows as 3.00 Hrs.
            var end = DateTime.Now.AddMinutes(-20);
            Assert.Equal(1, service.Client.SQLExecute("INSERT INTO TimeSheet (UserId, ShiftStart, ShiftEnd, PermissionId, PayType, HourlyPay, Archived, IsClockedOut) VALUES (2, '" + end.AddHours(-3).ToString("yyyy-MM-dd HH:mm:ss") + "', '" + end.ToString("yyyy-MM-dd HH:mm:ss") + "', 2, 0, 9, 0, 1)").Result);
            // One open order of subtotal 20 for user 2 gives the liability report's ORDERS TOTAL
            // (1): 20.00.
            Assert.Equal(1, service.Client.SQLExecute("INSERT INTO Tickets (UserId, OrderTypeId, SeatingChartId, Subtotal, Settled, Void, Archived, CheckIn, TimeDateStamp) VALUES (2, 2, 0, 20, 0, 0, 0, 0, GETDATE())").Result);
            Assert.Equal(1, service.Client.SQLExecute("UPDATE LocationSettingsBoolean SET SettingValue = 1 WHERE SettingKey = 'ServerBanking'").Result);
            var screen = RunAs(port, "5678", "tap TIME CLOCK\nwait 2000\ntap TIME CARD\nwait 2000\ntap #4\nwait 1500\ntap #1\nwait 1000\n"
                + "tap SCHEDULE\nwait 2000\ntap #1\nwait 1000\ntap BANK REPORT\nwait 2000\n");
            var card = screen.Substring(screen.IndexOf("=== TIME CARD ==="));
            Assert.Contains("3.00 Hrs", card);
            Assert.Contains("Report sent to receipt printer", card);
            var schedule = screen.Substring(screen.IndexOf("=== SCHEDULE ==="));
            Assert.Contains("Server", schedule);
            Assert.Contains("9:00 AM - 5:00 PM   8.00 Hrs", schedule);
            var bank = screen.Substring(screen.IndexOf("=== SERVERLIABILITIES ==="));
            Assert.Contains("SAM SERVER", bank);
            Assert.Contains("ORDERS TOTAL (1):  20.00", bank);
            string printed = null;
            // The printed report can appear later than the screen. So the folder, which may not
            // exist yet, is polled up to 20 times, 250 ms apart, about five seconds in all.
            for (var i = 0; i < 20 && printed == null; i++, Thread.Sleep(250))
                printed = Directory.Exists(Path.Combine(service.Folder, "Printers")) ? Directory.GetFiles(Path.Combine(service.Folder, "Printers"), "*Time-Clock-Report_*").FirstOrDefault() : null;
            Assert.NotNull(printed);
            Assert.Contains("3.00 Hrs", File.ReadAllText(printed));
        }
    }
}
