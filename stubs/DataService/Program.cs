// Stands in for the start of the store's data service: serves the app's client on
// http://127.0.0.1:<port>/api/ until stopped (DataServiceHost).
namespace DataService
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            DataServiceHost.Build(args).Run();
        }
    }
}
