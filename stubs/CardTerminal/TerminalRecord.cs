// Stands in for one entry of the card terminal's own journal: a card payment it approved, kept
// until its batch is closed so that it can be voided, adjusted or captured by its record number.
namespace CardTerminal
{
    public class TerminalRecord
    {
        public string RecordNo { get; set; }
        public string AuthCode { get; set; }
        public string RefNo { get; set; }
        public string InvoiceNo { get; set; }
        public string TranType { get; set; }
        /// <summary>Sale, PreAuth or Return.</summary>
        public string Kind { get; set; }
        public decimal Purchase { get; set; }
        public decimal Authorize { get; set; }
        public decimal Gratuity { get; set; }
        public bool Voided { get; set; }
        public int BatchNo { get; set; }
    }
}
