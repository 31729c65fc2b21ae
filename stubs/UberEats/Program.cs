// Stands in for the start of the Uber Eats order service: serves http://127.0.0.1:<port>/ until
// stopped (UberEatsService).
namespace UberEats
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            UberEatsService.Build(args).Run();
        }
    }
}
