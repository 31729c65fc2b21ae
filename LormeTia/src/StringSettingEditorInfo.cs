/*
 * Same shape as BooleanSettingEditorInfo, with the setting value kept as a string.
 */
namespace LormeTia
{
    public class StringSettingEditorInfo
    {
        public string SettingTypeDesc { get; set; }
        public string SettingKey { get; set; }
        public string SettingValue { get; set; }
        public int SettingId { get; set; }
        public string Description { get; set; }
    }
}
