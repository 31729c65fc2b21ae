/*
 * Describes one folio by index, name, room number and visibility.
 */
namespace LormeTia
{
    public class PmsFolio
    {
        public int FolioIndex { get; set; }
        public string FolioName { get; set; }
        public bool IsVisible { get; set; }
        public string RoomNumber { get; set; }
    }
}
