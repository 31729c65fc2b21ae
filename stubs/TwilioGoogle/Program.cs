// Stands in for the start of the Twilio messaging API and the Google Maps web services: serves
// http://127.0.0.1:<port>/ until stopped (TwilioGoogleService).
namespace TwilioGoogle
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            TwilioGoogleService.Build(args).Run();
        }
    }
}
