/*
 * Describes a standard report by its main SQL text, its sub-report SQL text, and whether the start
 * and end date inputs are enabled.
 */
using System;
using PropertyChanged;
using SettingsHelpers;
using System.ComponentModel;
namespace LormeTia
{
    public class StandardReportInfo : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        public String Sql { get; set; }
        public String SubReportSql { get; set; }
        public Boolean StartDateEnabled { get; set;}
        public Boolean EndDateEnabled { get; set; }
    }
}
