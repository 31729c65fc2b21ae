/*
 * Entity pairing an integer key with a postal code, stored in the AddressPostalCode column, and a
 * delivery zone id, each capped at 50 characters.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class AddressPostalCode
    {
        public int AddressPostalCodeId { get; set; }

        [StringLength(50)]
        [Column("AddressPostalCode")]
        public string AddressPostalCode1 { get; set; }

        [StringLength(50)]
        public string DeliveryZoneId { get; set; }
    }
}
