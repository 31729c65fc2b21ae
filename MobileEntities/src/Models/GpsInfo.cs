/*
 * Holds one position reading with device and driver names; only Altitude is nullable, so a missing
 * height reads as null rather than 0.
 */
using System;

namespace MobileEntities.Models
{
    public class GpsInfo
    {
        public double Latitiude { get; set; } 
        public double Longitude { get; set; } 
        public double? Altitude { get; set; }
        public DateTime DateTime { get; set; }
        public string Display { get; set; }
        public string DeviceId { get; set; }
        public string DriverName { get; set; }
    }
}
