using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading.Tasks;
using Microsoft.AspNetCore.Builder;
using Xunit;

namespace DataService.Tests
{
    /// <summary>
    /// The data service, in-process on a free 127.0.0.1 port, over a fresh store database in a
    /// temporary folder; Client is the app's own client (HttpClientAPI) pointed at it.
    /// </summary>
    public class RunningDataService : IAsyncLifetime
    {
        WebApplication _app;

        public string Folder { get; } = Path.Combine(Path.GetTempPath(), "DataServiceTests", Guid.NewGuid().ToString("N"));
        public string BaseAddress { get; private set; }
        public HttpClientAPI.Repository Client { get; private set; }
        protected virtual bool InventoryRun => true;

        public async Task InitializeAsync()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            _app = DataServiceHost.Build(new[] { "--DataService:Port=" + port, "--DataService:SqlFolder=" + Folder, "--DataService:InventoryRun=" + InventoryRun });
            await _app.StartAsync();
            BaseAddress = "http://127.0.0.1:" + port + "/api/";
            Client = new HttpClientAPI.Repository(BaseAddress);
        }

        public async Task DisposeAsync()
        {
            await _app.StopAsync();
            await _app.DisposeAsync();
            try { Directory.Delete(Folder, true); } catch { }
        }
    }
}
