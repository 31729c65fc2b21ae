/*
 * Bundles three lists (per-user shift counts, grid update entries and Schedule objects) with labor
 * cost and total hours as doubles. There is no constructor, so each list stays null until it is
 * assigned.
 */
using System.Collections.Generic;
using System.ComponentModel;

namespace LormeTia
{
    public class ScheduleEditorInfo: INotifyPropertyChanged
    {
        public List<SchedulePerUserShiftCountInfo> SchedulePerUserShiftCount { get; set; }
        public List<ScheduleGridUpdateInfo> ScheduleGridUpdateList { get; set; }
        public List<Schedule> ScheduleList { get; set; }
        public double LaborCost { get; set; }
        public double TotalHours { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
