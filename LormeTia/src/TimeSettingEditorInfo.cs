/*
 * Same as StringSettingEditorInfo. The value is a plain string, and nothing here checks its
 * format.
 */
namespace LormeTia
{
    public class TimeSettingEditorInfo
    {
        public string SettingTypeDesc { get; set; }
        public string SettingKey { get; set; }
        public string SettingValue { get; set; }
        public int SettingId { get; set; }
        public string Description { get; set; }
    }
}
