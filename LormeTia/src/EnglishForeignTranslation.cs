/*
 * Plain holder of paired English and foreign text with a screen id; it raises no change events.
 */
namespace LormeTia
{
    public class EnglishForeignTranslation
    {
        public string EnglishText { get; set; }
        public string ForeignText { get; set; }
        public int ScreenID { get; set; }
    }
}
