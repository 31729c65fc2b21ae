// Stands in for the start of the Cloudbeds hotel API: serves http://127.0.0.1:<port>/ until
// stopped (CloudbedsService).
namespace Cloudbeds
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            CloudbedsService.Build(args).Run();
        }
    }
}
