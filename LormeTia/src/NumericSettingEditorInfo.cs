/*
 * Same shape as BooleanSettingEditorInfo, except that the setting value is a double.
 */
namespace LormeTia
{
    public class NumericSettingEditorInfo
    {
        public string SettingTypeDesc { get; set; }
        public string SettingKey { get; set; }
        public double SettingValue { get; set; }
        public int SettingId { get; set; }
        public string Description { get; set; }
    }
}
