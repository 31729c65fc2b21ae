// Stands in for two outside web services that the POS calls and that can't be had here:
// - Twilio's messaging API: POST /2010-04-01/Accounts/{AccountSid}/Messages.json (form To, From,
//   Body; basic auth with the account sid) creates a message with a new SID, as the SMS editor's
//   send asks (PosExtensions Sms.SendTwilioSMS; setting WELSANEX_TWILIO_URL points it here). Each message
//   sent is written to the sent folder as Sms_<sid>.txt.
// - Google Maps web services: /maps/api/geocode/json, /maps/api/distancematrix/json,
//   /maps/api/directions/json and /maps/api/staticmap (a blank PNG picture of its size) (PosExtensions
//   _googleGeocode, GoogleDistance; NormeVia GoogleDirections, MapControlViewModel.GetMap, the
//   deliveries' GeocodeAddress; setting WELSANEX_GOOGLE_URL points them here). Addresses are placed
//   from a small table of streets ("<number> <street>", each house about 10 m along its street) or
//   taken as "lat,lng"; a reverse geocode (latlng=) names the house of that table at the point, else
//   gives the coordinates; distances are straight lines between the points, durations at the travel
//   mode's speed.
// Settings: TwilioGoogle:Port (environment WELSANEX_TWILIOGOOGLE_PORT, default 7769),
// TwilioGoogle:SentFolder (WELSANEX_SENT_FOLDER, default "Sent" under the current folder).
// 127.0.0.1 only.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using Microsoft.AspNetCore.Builder;
using Microsoft.AspNetCore.Hosting;
using Microsoft.AspNetCore.Http;
using Microsoft.Extensions.Configuration;
using Newtonsoft.Json.Linq;

namespace TwilioGoogle
{
    public static class TwilioGoogleService
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        // The streets that the stand-in knows: where house number 0 stands, and the way the
        // numbers run (degrees of latitude and longitude per house).
        static readonly (string Street, double Lat, double Lng, double DLat, double DLng)[] Streets =
        {
            ("main st", 43.6500, -79.3800, 0.0000, 0.0001),
            ("elm st", 43.6550, -79.3900, 0.0001, 0.0000),
            ("oak rd", 43.6600, -79.3700, 0.0001, 0.0001),
            ("bay st", 43.6450, -79.3850, 0.0001, 0.0000),
            ("king st", 43.6480, -79.3950, 0.0000, 0.0001),
        };

        public static WebApplication Build(string[] args)
        {
            var builder = WebApplication.CreateBuilder(new WebApplicationOptions { Args = args, ContentRootPath = AppContext.BaseDirectory });
            var fromEnvironment = new Dictionary<string, string>();
            if (Environment.GetEnvironmentVariable("WELSANEX_TWILIOGOOGLE_PORT") is string port && port != "") fromEnvironment["TwilioGoogle:Port"] = port;
            if (Environment.GetEnvironmentVariable("WELSANEX_SENT_FOLDER") is string folder && folder != "") fromEnvironment["TwilioGoogle:SentFolder"] = folder;
            builder.Configuration.AddInMemoryCollection(fromEnvironment);
            builder.Configuration.AddCommandLine(args);
            builder.WebHost.UseUrls("http://127.0.0.1:" + builder.Configuration.GetValue("TwilioGoogle:Port", 7769));
            var sentFolder = Path.GetFullPath(builder.Configuration["TwilioGoogle:SentFolder"] ?? "Sent");
            var app = builder.Build();

            app.MapPost("/2010-04-01/Accounts/{accountSid}/Messages.json", async context =>
            {
                var accountSid = (string)context.Request.RouteValues["accountSid"];
                // Only the user name of the basic authorization is checked, against the account
                // SID in the path, and any password passes here, unlike Twilio, which also checks
                // the auth token.
                if (BasicUser(context) != accountSid)
                {
                    await Reply(context, 401, new JObject { ["code"] = 20003, ["message"] = "Authenticate", ["status"] = 401 });
                    return;
                }
                var form = await context.Request.ReadFormAsync();
                string to = form["To"], from = form["From"], body = form["Body"];
                // A missing From is accepted here, unlike Twilio, which needs a From number or a
                // messaging service SID.
                if (string.IsNullOrEmpty(to) || string.IsNullOrEmpty(body))
                {
                    await Reply(context, 400, new JObject { ["code"] = 21604, ["message"] = "A 'To' phone number and a 'Body' are required.", ["status"] = 400 });
                    return;
                }
                var sid = "SM" + Convert.ToHexString(RandomNumberGenerator.GetBytes(16)).ToLowerInvariant();
                var now = DateTime.UtcNow.ToString("ddd, dd MMM yyyy HH:mm:ss +0000", Inv);
                Directory.CreateDirectory(sentFolder);
                await File.WriteAllTextAsync(Path.Combine(sentFolder, "Sms_" + sid + ".txt"), "To: " + to + "\nFrom: " + from + "\nDate: " + now + "\n\n" + body + "\n");
                // num_segments counts one per 153 characters, so a 160-character body gives (160 +
                // 152) / 153 = 2, where Twilio sends up to 160 GSM-7 characters as one segment.
                await Reply(context, 201, new JObject
                {
                    ["sid"] = sid, ["account_sid"] = accountSid, ["to"] = to, ["from"] = from, ["body"] = body, ["status"] = "queued",
                    ["direction"] = "outbound-api", ["num_segments"] = ((body.Length + 152) / 153).ToString(Inv), ["num_media"] = "0",
                    ["date_created"] = now, ["date_updated"] = now, ["api_version"] = "2010-04-01",
                    ["uri"] = "/2010-04-01/Accounts/" + accountSid + "/Messages/" + sid + ".json"
                });
            });

            // The key parameter is never read by this or the other Maps routes, unlike Google,
            // which refuses requests without a valid API key.
            app.MapGet("/maps/api/geocode/json", async context =>
            {
                var latlng = (string)context.Request.Query["latlng"];
                var point = Place(latlng ?? context.Request.Query["address"]);
                // With neither latlng nor address, Place gets an empty string and the reply is
                // ZERO_RESULTS, where Google answers INVALID_REQUEST.
                if (point == null) { await Reply(context, 200, new JObject { ["results"] = new JArray(), ["status"] = "ZERO_RESULTS" }); return; }
                // A single result with only formatted_address and geometry.location comes back;
                // Google adds place_id, address_components and types, and its reverse geocode
                // lists several results.
                await Reply(context, 200, new JObject
                {
                    ["results"] = new JArray(new JObject
                    {
                        ["formatted_address"] = latlng != null ? Address(point.Value) : ((string)context.Request.Query["address"]).Trim(),
                        ["geometry"] = new JObject { ["location"] = Point(point.Value) }
                    }),
                    ["status"] = "OK"
                });
            });

            app.MapGet("/maps/api/distancematrix/json", async context =>
            {
                var q = context.Request.Query;
                var origins = ((string)q["origins"] ?? "").Split('|');
                var destinations = ((string)q["destinations"] ?? "").Split('|');
                var rows = new JArray(origins.Select(o => new JObject
                {
                    ["elements"] = new JArray(destinations.Select(d =>
                    {
                        var a = Place(o);
                        var b = Place(d);
                        if (a == null || b == null) return new JObject { ["status"] = "NOT_FOUND" };
                        var element = Trip(a.Value, b.Value, q["mode"], q["units"]);
                        element["status"] = "OK";
                        return element;
                    }))
                }));
                // origin_addresses and destination_addresses echo the query text as given, where
                // Google gives its own formatted addresses.
                await Reply(context, 200, new JObject
                {
                    ["origin_addresses"] = new JArray(origins), ["destination_addresses"] = new JArray(destinations), ["rows"] = rows, ["status"] = "OK"
                });
            });

            // The static map: a plain blank picture of the requested size (at most 640 a side).
            app.MapGet("/maps/api/staticmap", async context =>
            {
                var size = ((string)context.Request.Query["size"] ?? "640x640").Split('x').Select(v => Math.Clamp(int.TryParse(v, out var n) ? n : 640, 1, 640)).ToArray();
                context.Response.ContentType = "image/png";
                await context.Response.Body.WriteAsync(BlankPng(size[0], size.Length > 1 ? size[1] : size[0]));
            });

            app.MapGet("/maps/api/directions/json", async context =>
            {
                var q = context.Request.Query;
                var origin = Place(q["origin"]);
                var destination = Place(q["destination"]);
                var waypointText = ((string)q["waypoints"] ?? "").Split('|', StringSplitOptions.RemoveEmptyEntries).ToList();
                var optimize = waypointText.Remove("optimize:true");
                var waypoints = waypointText.Select(Place).ToList();
                // A missing origin or destination also gives NOT_FOUND here, where Google answers
                // INVALID_REQUEST.
                if (origin == null || destination == null || waypoints.Any(w => w == null))
                {
                    await Reply(context, 200, new JObject { ["routes"] = new JArray(), ["status"] = "NOT_FOUND" });
                    return;
                }
                // With optimize, the stops are taken nearest first from where the driver stands.
                var order = Enumerable.Range(0, waypoints.Count).ToList();
                // The greedy pick never looks ahead to the destination, so its order can differ
                // from Google's, which orders the waypoints for the whole route.
                if (optimize)
                {
                    order.Clear();
                    var at = origin.Value;
                    while (order.Count < waypoints.Count)
                    {
                        var next = Enumerable.Range(0, waypoints.Count).Where(i => !order.Contains(i)).OrderBy(i => Metres(at, waypoints[i].Value)).First();
                        order.Add(next);
                        at = waypoints[next].Value;
                    }
                }
                var points = new List<(double Lat, double Lng)> { origin.Value };
                points.AddRange(order.Select(i => waypoints[i].Value));
                points.Add(destination.Value);
                var names = new List<string> { q["origin"] };
                names.AddRange(order.Select(i => waypointText[i]));
                names.Add(q["destination"]);
                var legs = new JArray();
                for (var i = 0; i < points.Count - 1; i++)
                {
                    var trip = Trip(points[i], points[i + 1], q["mode"], q["units"]);
                    // Each leg holds one step straight to its next stop, where Google lists the
                    // turn-by-turn steps along the road.
                    var step = (JObject)trip.DeepClone();
                    step["start_location"] = Point(points[i]);
                    step["end_location"] = Point(points[i + 1]);
                    step["travel_mode"] = ((string)q["mode"] ?? "driving").ToUpperInvariant();
                    step["html_instructions"] = "Head to <b>" + names[i + 1] + "</b>";
                    step["polyline"] = new JObject { ["points"] = Polyline(new[] { points[i], points[i + 1] }) };
                    trip["start_location"] = Point(points[i]);
                    trip["end_location"] = Point(points[i + 1]);
                    trip["start_address"] = names[i];
                    trip["end_address"] = names[i + 1];
                    trip["steps"] = new JArray(step);
                    legs.Add(trip);
                }
                await Reply(context, 200, new JObject
                {
                    ["routes"] = new JArray(new JObject
                    {
                        ["bounds"] = new JObject
                        {
                            ["northeast"] = Point((points.Max(p => p.Lat), points.Max(p => p.Lng))),
                            ["southwest"] = Point((points.Min(p => p.Lat), points.Min(p => p.Lng)))
                        },
                        ["copyrights"] = "Map data (stand-in)", ["legs"] = legs, ["summary"] = "straight lines",
                        ["overview_polyline"] = new JObject { ["points"] = Polyline(points) },
                        ["warnings"] = new JArray(), ["waypoint_order"] = new JArray(order)
                    }),
                    ["status"] = "OK"
                });
            });
            return app;
        }

        /// <summary>Where an address stands: "lat,lng" as given, or "number street ..." from the table.</summary>
        static (double Lat, double Lng)? Place(string address)
        {
            address = (address ?? "").Trim();
            var pair = Regex.Match(address, @"^(-?\d+(?:\.\d+)?)\s*,\s*(-?\d+(?:\.\d+)?)$");
            if (pair.Success) return (double.Parse(pair.Groups[1].Value, Inv), double.Parse(pair.Groups[2].Value, Inv));
            var text = Regex.Replace(address.ToLowerInvariant(), @"\s+", " ");
            var street = Streets.FirstOrDefault(s => text.Contains(s.Street));
            if (street.Street == null) return null;
            var number = Regex.Match(text, @"\d+");
            var n = number.Success ? int.Parse(number.Value, Inv) : 0;
            return (Math.Round(street.Lat + n * street.DLat, 6), Math.Round(street.Lng + n * street.DLng, 6));
        }

        /// <summary>The address at a point: "<number> <Street>" of the table where a house stands there, else "lat,lng".</summary>
        static string Address((double Lat, double Lng) p)
        {
            foreach (var s in Streets)
            {
                var n = Math.Round(s.DLat != 0 ? (p.Lat - s.Lat) / s.DLat : (p.Lng - s.Lng) / s.DLng);
                if (n >= 0 && Math.Abs(s.Lat + n * s.DLat - p.Lat) < 0.00005 && Math.Abs(s.Lng + n * s.DLng - p.Lng) < 0.00005)
                    return n.ToString(Inv) + " " + Inv.TextInfo.ToTitleCase(s.Street);
            }
            return p.Lat.ToString(Inv) + "," + p.Lng.ToString(Inv);
        }

        /// <summary>The straight-line distance (metres) between two points on the earth.</summary>
        static double Metres((double Lat, double Lng) a, (double Lat, double Lng) b)
        {
            const double R = 6371000;
            double rad(double d) => d * Math.PI / 180;
            var h = Math.Pow(Math.Sin(rad(b.Lat - a.Lat) / 2), 2) + Math.Cos(rad(a.Lat)) * Math.Cos(rad(b.Lat)) * Math.Pow(Math.Sin(rad(b.Lng - a.Lng) / 2), 2);
            return 2 * R * Math.Asin(Math.Sqrt(h));
        }

        /// <summary>Distance and duration of a trip as Google writes them (units: metric or imperial).</summary>
        static JObject Trip((double Lat, double Lng) a, (double Lat, double Lng) b, string mode, string units)
        {
            var metres = Metres(a, b);
            var kmPerHour = (mode ?? "driving").ToLowerInvariant() switch { "walking" => 5.0, "bicycling" => 15.0, "transit" => 25.0, _ => 40.0 };
            var seconds = (int)Math.Round(metres / (kmPerHour * 1000 / 3600));
            var minutes = Math.Max(1, (int)Math.Round(seconds / 60.0));
            var distanceText = string.Equals(units, "imperial", StringComparison.OrdinalIgnoreCase)
                ? (metres / 1609.344).ToString("0.0", Inv) + " mi"
                : (metres / 1000).ToString("0.0", Inv) + " km";
            return new JObject
            {
                ["distance"] = new JObject { ["text"] = distanceText, ["value"] = (int)Math.Round(metres) },
                ["duration"] = new JObject { ["text"] = minutes + (minutes == 1 ? " min" : " mins"), ["value"] = seconds }
            };
        }

        /// <summary>A blank (light grey) PNG picture of this size.</summary>
        static byte[] BlankPng(int width, int height)
        {
            var pixels = new byte[height * (width * 3 + 1)];
            for (var i = 0; i < pixels.Length; i++) pixels[i] = (byte)(i % (width * 3 + 1) == 0 ? 0 : 0xE0);
            var png = new MemoryStream();
            png.Write(new byte[] { 0x89, 0x50, 0x4E, 0x47, 0x0D, 0x0A, 0x1A, 0x0A });
            var header = new byte[13];
            System.Buffers.Binary.BinaryPrimitives.WriteInt32BigEndian(header, width);
            System.Buffers.Binary.BinaryPrimitives.WriteInt32BigEndian(header.AsSpan(4), height);
            header[8] = 8; header[9] = 2;
            Chunk(png, "IHDR", header);
            var data = new MemoryStream();
            using (var zlib = new System.IO.Compression.ZLibStream(data, System.IO.Compression.CompressionLevel.Fastest, true)) zlib.Write(pixels);
            Chunk(png, "IDAT", data.ToArray());
            Chunk(png, "IEND", Array.Empty<byte>());
            return png.ToArray();
        }

        static void Chunk(Stream png, string type, byte[] data)
        {
            var length = new byte[4];
            System.Buffers.Binary.BinaryPrimitives.WriteInt32BigEndian(length, data.Length);
            png.Write(length);
            var typed = Encoding.ASCII.GetBytes(type).Concat(data).ToArray();
            png.Write(typed);
            uint crc = 0xFFFFFFFF;
            foreach (var b in typed)
            {
                crc ^= b;
                for (var k = 0; k < 8; k++) crc = (crc & 1) != 0 ? 0xEDB88320 ^ (crc >> 1) : crc >> 1;
            }
            var sum = new byte[4];
            System.Buffers.Binary.BinaryPrimitives.WriteUInt32BigEndian(sum, ~crc);
            png.Write(sum);
        }

        static JObject Point((double Lat, double Lng) p) => new JObject { ["lat"] = p.Lat, ["lng"] = p.Lng };

        /// <summary>Google's encoded polyline of the points.</summary>
        static string Polyline(IEnumerable<(double Lat, double Lng)> points)
        {
            var text = new StringBuilder();
            long lastLat = 0, lastLng = 0;
            foreach (var p in points)
            {
                long lat = (long)Math.Round(p.Lat * 1e5), lng = (long)Math.Round(p.Lng * 1e5);
                foreach (var delta in new[] { lat - lastLat, lng - lastLng })
                {
                    var v = delta < 0 ? ~(delta << 1) : delta << 1;
                    while (v >= 0x20) { text.Append((char)((0x20 | (v & 0x1f)) + 63)); v >>= 5; }
                    text.Append((char)(v + 63));
                }
                lastLat = lat; lastLng = lng;
            }
            return text.ToString();
        }

        /// <summary>The user name of the request's basic authorization, or null.</summary>
        static string BasicUser(HttpContext context)
        {
            var header = (string)context.Request.Headers.Authorization;
            if (header == null || !header.StartsWith("Basic ", StringComparison.OrdinalIgnoreCase)) return null;
            try { return Encoding.UTF8.GetString(Convert.FromBase64String(header.Substring(6).Trim())).Split(':')[0]; }
            catch (FormatException) { return null; }
        }

        static async Task Reply(HttpContext context, int status, JObject body)
        {
            context.Response.StatusCode = status;
            context.Response.ContentType = "application/json";
            await context.Response.WriteAsync(body.ToString(Newtonsoft.Json.Formatting.None));
        }
    }
}
