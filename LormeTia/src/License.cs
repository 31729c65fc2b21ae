/*
 * License record holding order, business, contact, vendor, serial, station and installation
 * details, a void flag, a GUID, a timestamp, and IP address and region values both as requested
 * and as looked up.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Security.Claims;

namespace LormeTia
{
    public class License
    {
        /// <summary>
        /// The data-annotations Key attribute marks LicenseId as the record's primary key.
        /// </summary>
        [Key]
        public int LicenseId { get; set; }
        public string OrderNumber { get; set; }
        public string BusinessName { get; set; }
        public string Email { get; set; }
        public string Vendor { get; set; }
        public string SerialNumber { get; set; }
        public DateTime TimeStamp { get; set; }
        public string Version { get; set; }
        public Boolean Void { get; set; }
        public Guid LicenseGuid { get; set; }
        public string StationName { get; set; }
        public string InstallationCode { get; set; }
        public string IpAddressRequest { get; set; }
        public string IpRegionRequest { get; set; }
        public string IpAddressLookup { get; set; }
        public string IpRegionLookup { get; set; }

    }

}
