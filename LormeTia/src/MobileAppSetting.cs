/*
 * Describes one store as a keyed record: merchant and store identifiers, contact details, colour
 * strings, logo and icon bytes and intro text, all as plain auto-properties.
 */
using System.ComponentModel.DataAnnotations;

namespace LormeTia
{
    public class MobileAppSetting
    {
        /// <summary>
        /// [Key] marks Id as the record's primary key for data-annotation-aware mapping.
        /// </summary>
        [Key]
        public int Id { get; set; }

        public string MerchantId { get; set; }

        public string StoreId { get; set; }

        public string StoreName { get; set; }

        public string Address { get; set; }

        public string Address2 { get; set; }

        public string Phone { get; set; }

        public string Email { get; set; }

        public string MobilePhone { get; set; }

        public string PrimaryColor { get; set; }

        public string PrimaryColorText { get; set; }

        public string SecondaryColor { get; set; }

        public string SecondaryColorText { get; set; }

        /// <summary>
        /// Images are held as raw bytes; no format or size is checked here.
        /// </summary>
        public byte[] LogoImage { get; set; }

        public byte[] AppIcon { get; set; }

        public string HomePageIntroText { get; set; }
    }
}
