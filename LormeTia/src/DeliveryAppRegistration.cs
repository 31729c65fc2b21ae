/*
 * Records a numeric code issued to a driver id at a given time. DriverName and CurrentLocation are
 * NotMapped, so they hold display values only and are never stored.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class DeliveryAppRegistration
    {
        [Key]
        public int Id { get; set; }
        public int DriverId { get; set; }
        public int Code { get; set; }
        public DateTime TimeStamp { get; set; }
        [NotMapped]
        public string DriverName { get; set; }
        [NotMapped]
        public string CurrentLocation { get; set; }
    }
}
