// Stands in for the card terminal's network side: the address the point of sale reaches it at
// (its DCDirectDevices row's IpAddress; port 8080 for device type 0, as ProcessDCDirectTransaction
// calls) and the one request it takes, POST ProcessEMVTransaction/ with the XML of the request.
using System;
using System.IO;
using System.Text;
using Microsoft.AspNetCore.Builder;
using Microsoft.AspNetCore.Hosting;
using Microsoft.AspNetCore.Http;
using Microsoft.Extensions.Configuration;
using Microsoft.Extensions.DependencyInjection;

namespace CardTerminal
{
    public static class CardTerminalHost
    {
        /// <summary>
        /// The terminal, ready to run. Settings (command line --CardTerminal:Address=..., or the
        /// environment WELSANEX_CARDTERMINAL_ADDRESS / WELSANEX_CARDTERMINAL_PORT): CardTerminal:Address
        /// (default 127.0.0.1), CardTerminal:Port (default 8080), CardTerminal:DeclineAbove (default
        /// 1000.00) and CardTerminal:Card (the card number that its pad reads, default 4111111111111111).
        /// </summary>
        public static WebApplication Build(string[] args)
        {
            var builder = WebApplication.CreateBuilder(new WebApplicationOptions { Args = args, ContentRootPath = AppContext.BaseDirectory });
            var config = builder.Configuration;
            var address = config["CardTerminal:Address"] ?? Environment.GetEnvironmentVariable("WELSANEX_CARDTERMINAL_ADDRESS") ?? "127.0.0.1";
            var port = config["CardTerminal:Port"] ?? Environment.GetEnvironmentVariable("WELSANEX_CARDTERMINAL_PORT") ?? "8080";
            builder.WebHost.UseUrls("http://" + address + ":" + port);
            var terminal = new Terminal(config.GetValue("CardTerminal:DeclineAbove", 1000.00m), config["CardTerminal:Card"] ?? "4111111111111111");
            builder.Services.AddSingleton(terminal);
            var app = builder.Build();
            app.MapPost("/ProcessEMVTransaction", async context =>
            {
                using var reader = new StreamReader(context.Request.Body);
                var reply = terminal.Answer(await reader.ReadToEndAsync());
                context.Response.ContentType = "text/xml";
                await context.Response.WriteAsync(reply, Encoding.UTF8);
            });
            return app;
        }
    }
}
