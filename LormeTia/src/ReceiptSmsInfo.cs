/*
 * Bundles the bytes of a receipt with a file name, a phone number and message text.
 */
namespace LormeTia
{
    public class ReceiptSmsInfo
    {
        public byte[] Receipt { get; set; }
        public string FileName { get; set; }
        public string Phone { get; set; }
        public string Message { get; set; }
    }
}
