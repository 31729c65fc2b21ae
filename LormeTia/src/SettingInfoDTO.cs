/*
 * Carries one setting's id, key, description, type description and value as plain properties, with
 * the value kept as a string.
 */
namespace LormeTia
{
    public class SettingInfoDTO
    {
        public int SettingId { get; set; }
        public string SettingKey { get; set; }
        public string Description { get; set; }
        public string SettingTypeDescription { get; set; }
        public string SettingValue { get; set; }
    }
}
