/*
 * Data holder for one setting with a bool value, plus its key, integer id, type text and
 * description.
 */
namespace LormeTia
{
    public class BooleanSettingEditorInfo
    {
        public string SettingTypeDesc { get; set; }
        public string SettingKey { get; set; }
        public bool SettingValue { get; set; }
        public int SettingId { get; set; }
        public string Description { get; set; }
    }
}
