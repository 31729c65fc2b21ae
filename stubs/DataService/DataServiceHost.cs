// Stands in for the store's data service host: its settings, the database it serves from and
// the routes under http://127.0.0.1:<port>/api/ that the app's client (HttpClientAPI) calls.
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Data.SqlClient;
using System.IO;
using Microsoft.AspNetCore.Builder;
using Microsoft.AspNetCore.Hosting;
using Microsoft.Extensions.Configuration;

namespace DataService
{
    public static class DataServiceHost
    {
        /// <summary>
        /// The service, ready to run. Settings: DataService:Port (environment WELSANEX_DATASERVICE_PORT,
        /// default 765) and DataService:SqlFolder, the folder of the database files (environment
        /// WELSANEX_SQL_FOLDER, default the SQL Server stand-in's own folder); the command line
        /// (--DataService:Port=...) comes first.
        /// </summary>
        public static WebApplication Build(string[] args)
        {
            var builder = WebApplication.CreateBuilder(new WebApplicationOptions { Args = args, ContentRootPath = AppContext.BaseDirectory });
            var fromEnvironment = new Dictionary<string, string>();
            if (Environment.GetEnvironmentVariable("WELSANEX_DATASERVICE_PORT") is string port && port != "")
                fromEnvironment["DataService:Port"] = port;
            if (Environment.GetEnvironmentVariable("WELSANEX_SQL_FOLDER") is string folder && folder != "")
                fromEnvironment["DataService:SqlFolder"] = folder;
            builder.Configuration.AddInMemoryCollection(fromEnvironment);
            builder.Configuration.AddCommandLine(args);

            var sqlFolder = builder.Configuration["DataService:SqlFolder"];
            if (!string.IsNullOrWhiteSpace(sqlFolder))
                Environment.SetEnvironmentVariable("WELSANEX_SQL_FOLDER", Path.GetFullPath(sqlFolder));
            builder.WebHost.UseUrls("http://127.0.0.1:" + builder.Configuration.GetValue("DataService:Port", 765));

            DbProviderFactories.RegisterFactory("System.Data.SqlClient", SqlClientFactory.Instance);
            StoreDatabase.CreateWhenMissing();

            var app = builder.Build();
            var api = app.MapGroup("/api");
            foreach (var route in FunctionRoute.ReadTable(Path.Combine(AppContext.BaseDirectory, "routes.txt")))
                api.MapMethods(route.Route, new[] { route.Verb }, route.Handle);
            OwnRoutes.Map(api);
            PrintServer.Start(app);
            return app;
        }
    }
}
