/*
 * Maps a keyed row linking a printer id to an integer mode. The constructor does nothing.
 */
namespace LormeTia
{
    using System.ComponentModel.DataAnnotations;

    public partial class CallCenterPrepPrinter
    {
        public CallCenterPrepPrinter()
        {
        }

        [Key]
        public int Id { get; set; }

        public int PrinterId { get; set; }

        public int PrinterMode { get; set; }
    }
}
