/*
 * Label printer options: a flag for printing modifiers, plus business details that default to
 * empty strings rather than null.
 */
namespace LormeTia
{
    public class LabelPrinterSettings
    {
        public bool LabelPrintModifiers  { get; set; }

        public string BusinessName { get; set; } = string.Empty;

        public string BusinessAddress { get; set; } = string.Empty;

        public string BusinessPhone { get; set; } = string.Empty;
    }
}
