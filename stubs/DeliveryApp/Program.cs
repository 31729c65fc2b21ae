// Stands in for the start of the delivery app's web service: serves http://127.0.0.1:<port>/ until
// stopped (DeliveryAppService).
namespace DeliveryApp
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            DeliveryAppService.Build(args).Run();
        }
    }
}
