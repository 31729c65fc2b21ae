// Stands in for the start of the cloud service's gift card ledger: serves http://127.0.0.1:<port>/
// until stopped (CloudGiftCardService).
namespace CloudService
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            CloudGiftCardService.Build(args).Run();
        }
    }
}
