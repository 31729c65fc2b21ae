/*
 * Reports whether an end-of-day drawer reset is required and holds a list of
 * PosStationCashDrawerIdPair values. The constructor starts the list empty and writes any
 * exception to ErrorLog instead of throwing. Setters raise PropertyChanged through the weaver.
 */
using PropertyChanged;
using SettingsHelpers;
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace LormeTia
{
    [AddINotifyPropertyChangedInterface]
    public class EndOfDayDrawerResetRequiredInfo : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        public EndOfDayDrawerResetRequiredInfo()
        {
            try
            {
                this.PosStationCashDrawerId = new List<PosStationCashDrawerIdPair>();
            }
            catch (Exception ex)
            {
                ErrorLog.WriteErrorLog(ex);
            }
        }
        public bool DrawerResetRequired { get; set; } = false;
        public List<PosStationCashDrawerIdPair> PosStationCashDrawerId { get; set; }
    }
}
