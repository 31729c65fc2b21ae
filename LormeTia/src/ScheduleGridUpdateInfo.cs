/*
 * Data holder with a labor cost, a schedule date, and integer ids for permission, schedule, shift
 * and user. It declares PropertyChanged to implement INotifyPropertyChanged.
 */
using System;
using System.ComponentModel;

namespace LormeTia
{
    public class ScheduleGridUpdateInfo : INotifyPropertyChanged
    {
        public double LaborCost { get; set; }
        public int PermissionId { get; set; }
        public DateTime ScheduleDate { get; set; }
        public int ScheduleId { get; set; }
        public int ShiftId { get; set; }
        public int UserId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
