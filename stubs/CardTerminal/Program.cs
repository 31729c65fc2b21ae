// Stands in for the card terminal's power switch: answers the point of sale's requests on
// http://<CardTerminal:Address>:<CardTerminal:Port>/ until stopped (CardTerminalHost).
namespace CardTerminal
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            CardTerminalHost.Build(args).Run();
        }
    }
}
