/*
 * Entity holding a city name of at most 50 characters, stored in the AddressCity column, with an
 * integer key.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class AddressCity
    {
        public int AddressCityId { get; set; }

        [StringLength(50)]
        [Column("AddressCity")]
        public string AddressCity1 { get; set; }
    }
}
