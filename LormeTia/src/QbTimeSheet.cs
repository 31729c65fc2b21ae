/*
 * Records a person's full name, permission name, and the start and end times of a shift.
 */
using System;

namespace LormeTia
{
    public class QbTimeSheet
    {
        public string FullName { get; set; }
        public string PermissionName { get; set; }
        public DateTime ShiftStart { get; set; }
        public DateTime ShiftEnd { get; set; }
    }
}
