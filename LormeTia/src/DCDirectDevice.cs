/*
 * Stores identifying and network details for one device, keyed by Id; DeviceType is a plain
 * integer whose values are not defined here.
 */
using System.ComponentModel.DataAnnotations;

namespace LormeTia
{
    public class DCDirectDevice
    {
        [Key]
        public int Id { get; set; }
        public string SerialNumber { get; set; }
        public string Description { get; set; }
        public string IpAddress { get; set; }
        public string SecureDeviceId { get; set; }
        public int DeviceType { get; set; }
    }
}
