/*
 * Holds a list of Schedule objects together with total hours and labor cost.
 */
using System.Collections.Generic;
using PropertyChanged;

namespace LormeTia
{
    /// <summary>
    /// The PropertyChanged library weaves change notification into these setters at build time.
    /// </summary>
    [AddINotifyPropertyChangedInterface]
    public class ScheduleInfo
    {
        public ScheduleInfo()
        {
            // The list starts empty rather than null, so readers can enumerate it at once.
            Schedule = new List<Schedule>();
        }

        public List<Schedule> Schedule { get; set; }

        public double TotalHours { get; set; }

        public double LaborCost { get; set; }
    }
}
