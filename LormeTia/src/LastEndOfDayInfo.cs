/*
 * Pairs the last end-of-day date with a flag saying whether one exists.
 */
using System;

namespace LormeTia
{
    public class LastEndOfDayInfo
    {
        public DateTime LastEndOfDayDate { get; set; }

        public bool LastEndOfDayExists { get; set; }
    }
}
