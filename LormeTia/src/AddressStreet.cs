/*
 * Entity holding a street name of up to 50 characters, stored in the AddressStreet column, keyed
 * by an integer.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class AddressStreet
    {
        public int AddressStreetId { get; set; }

        [StringLength(50)]
        [Column("AddressStreet")]
        public string AddressStreet1 { get; set; }
    }
}
