// Stands in for the delivery app's web service that the deliveries screen calls about the drivers'
// phones (NormeVia DeliveriesViewModel: VerifyCode, GetCurrentLocation, GetStaticMap; setting
// WELSANEX_DELIVERY_URL points it here), its devices held in memory. What a driver's phone sends:
// POST /devices/{code} (the code it shows) and POST /devices/{code}/gps (a position, MobileEntities' GpsPost
// as JSON). The POS asks GET api/pos/activatedevice?code=&driverId=&driverName= (200 and the driver
// recorded for a code that a phone sent, 404 for another), api/pos/getcurrentlocation?code= (the
// latest position as "lat,lng", "0,0" when none) and api/pos/getdevicegps?code= (the device's
// positions, newest first, each with the device's code and its driver's name).
// Setting: DeliveryApp:Port (environment WELSANEX_DELIVERYAPP_PORT, default 7770), 127.0.0.1 only.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.AspNetCore.Builder;
using Microsoft.AspNetCore.Hosting;
using Microsoft.AspNetCore.Http;
using Microsoft.Extensions.Configuration;
using Newtonsoft.Json.Linq;

namespace DeliveryApp
{
    public static class DeliveryAppService
    {
        /// <summary>A phone that sent its code: its driver once activated, and its positions in the order sent.</summary>
        class Device
        {
            public string DriverId, DriverName;
            public readonly List<JObject> Positions = new List<JObject>();
        }

        public static WebApplication Build(string[] args)
        {
            var builder = WebApplication.CreateBuilder(new WebApplicationOptions { Args = args, ContentRootPath = AppContext.BaseDirectory });
            if (Environment.GetEnvironmentVariable("WELSANEX_DELIVERYAPP_PORT") is string port && port != "")
                builder.Configuration.AddInMemoryCollection(new Dictionary<string, string> { ["DeliveryApp:Port"] = port });
            builder.Configuration.AddCommandLine(args);
            builder.WebHost.UseUrls("http://127.0.0.1:" + builder.Configuration.GetValue("DeliveryApp:Port", 7770));
            var app = builder.Build();
            var devices = new ConcurrentDictionary<string, Device>();

            app.MapPost("/devices/{code}", (string code) =>
            {
                devices.TryAdd(code, new Device());
                return Results.Ok();
            });
            app.MapPost("/devices/{code}/gps", async (HttpContext context, string code) =>
            {
                if (!devices.TryGetValue(code, out var device)) { context.Response.StatusCode = 404; return; }
                var position = JObject.Parse(await new StreamReader(context.Request.Body).ReadToEndAsync());
                position["Id"] = Guid.NewGuid();
                position["DeviceId"] = code;
                lock (device) device.Positions.Add(position);
                context.Response.StatusCode = 200;
            });

            app.MapGet("/api/pos/activatedevice", (string code, string driverId, string driverName) =>
            {
                if (code == null || !devices.TryGetValue(code, out var device)) return Results.NotFound("unknown verification code");
                lock (device) { device.DriverId = driverId; device.DriverName = driverName; }
                return Results.Ok();
            });
            app.MapGet("/api/pos/getcurrentlocation", (string code) =>
            {
                JObject last = null;
                if (code != null && devices.TryGetValue(code, out var device)) lock (device) last = device.Positions.LastOrDefault();
                return last == null ? "0,0" : ((double)last["Latitude"]).ToString(CultureInfo.InvariantCulture) + "," + ((double)last["Longitude"]).ToString(CultureInfo.InvariantCulture);
            });
            app.MapGet("/api/pos/getdevicegps", async (HttpContext context, string code) =>
            {
                var positions = new JArray();
                if (code != null && devices.TryGetValue(code, out var device))
                    lock (device)
                        foreach (var position in Enumerable.Reverse(device.Positions))
                        {
                            var copy = (JObject)position.DeepClone();
                            copy["DriverName"] = device.DriverName;
                            positions.Add(copy);
                        }
                context.Response.ContentType = "application/json";
                await context.Response.WriteAsync(positions.ToString(Newtonsoft.Json.Formatting.None));
            });
            return app;
        }
    }
}
