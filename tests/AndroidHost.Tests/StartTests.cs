/*
 * Checks the app's first start. With a fresh preferences file and a port where nothing listens,
 * the connection page shows its error and still saves the typed address.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using AndroidHost;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace AndroidHost.Tests
{
    public class StartTests
    {
        /// <summary>Runs the app from its start in the host on a typed script and returns what the screen showed.</summary>
        internal static string RunApp(string script)
        {
            var output = new StringWriter();
            new Host(output).Run(() => new LanviVel.App(), new StringReader(script));
            return output.ToString();
        }

        /// <summary>
        /// Binding port 0 lets the system choose a free port; stopping the listener at once leaves
        /// nothing answering there.
        /// </summary>
        internal static int FreePort()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        [Fact]
        public void FirstStartShowsTheConnectionPageAndItsErrorWhileNoServiceAnswers()
        {
            // A new file name on each run, so the start finds no saved settings.
            var preferences = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".json");
            Environment.SetEnvironmentVariable("WELSANEX_PREFERENCES", preferences);

            var screen = RunApp($"type 1 127.0.0.1\ntype 2 {FreePort()}\ntap Save & Test\nwait 1000\nquit\n");

            Assert.StartsWith("=== Connection Settings ===", screen);
            Assert.Contains("Connection error. Verify that the data service application is running", screen);
            Assert.Contains("\"DataServiceIp\":\"127.0.0.1\"", File.ReadAllText(preferences));
        }
    }
}
