/*
 * Holds phone number format settings along with a number. The constructor defaults to a length of
 * 7, group lengths of 3, 4 and 1, and no digits-only restriction.
 */
namespace LormeTia
{
    // Data Entitiy Class
    public class PhoneFormatSettings
    {
        // Entity constructor
        public PhoneFormatSettings()
        {
            PhoneNumberFormatLength = 7;
            PhoneNumberFormatLengthGroup1 = 3;
            PhoneNumberFormatLengthGroup2 = 4;
            PhoneNumberFormatLengthGroup3 = 1;
            PhoneNumberFormatNumbersOnly = false;
        }


        public int PhoneNumberFormatLength { get; set; }

        public int PhoneNumberFormatLengthGroup1 { get; set; }

        public int PhoneNumberFormatLengthGroup2 { get; set; }

        public int PhoneNumberFormatLengthGroup3 { get; set; }

        public bool PhoneNumberFormatNumbersOnly { get; set; }

        /// <summary>
        /// The constructor does not set this, so it stays null until assigned.
        /// </summary>
        public string PhoneNumber { get; set; }
    }
}
