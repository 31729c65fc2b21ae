/*
 * Stores one timestamped debug message tied to a station id, keyed by Id for storage.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace LormeTia
{
    public class DebugLogInfo
    {
        [Key]
        public int Id { get; set; }
        public int StationId { get; set; }
        public string Message { get; set; }
        public DateTime TimeStamp { get; set; }
    }
}
