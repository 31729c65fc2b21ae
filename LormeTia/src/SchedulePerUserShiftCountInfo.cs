/*
 * Data holder pairing a user id and schedule date with an integer count. It declares
 * PropertyChanged for INotifyPropertyChanged.
 */
using System;
using System.ComponentModel;

namespace LormeTia
{
    public class SchedulePerUserShiftCountInfo: INotifyPropertyChanged
    {
        public int Count { get; set; }
        public DateTime ScheduleDate { get; set; }
        public int UserId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
