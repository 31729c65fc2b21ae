/*
 * Defines a stored position record keyed by a Guid; Address and MarkerIndex are NotMapped, so they
 * exist only in memory and are left out of the database mapping.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace MobileEntities.Models
{
    public class GpsPost  
    {
        [Key]
        public Guid Id { get; set; }
        public double Longitude { get; set; }
        public double Latitude { get; set; }
        public double Altitude { get; set; }
        public DateTime TimeStamp { get; set; }
        public string DeviceId { get; set; }
        public string DriverName { get; set; }

        [NotMapped]
        public string Address { get; set; }

        [NotMapped]
        public string MarkerIndex { get; set; }
    }
}
