/*
 * Describes one report group for binding: button text, English name, image id, enable flag,
 * definition text, id and path, and a collection of ReportDetailsInfo entries.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using PropertyChanged;
using SettingsHelpers;


namespace LormeTia
{
    /// <summary>
    /// The PropertyChanged (Fody) attribute weaves each setter to raise PropertyChanged, so
    /// reassigning any property, Reports included, notifies bindings. Items added to Reports are
    /// announced by ObservableCollection itself.
    /// </summary>
    [AddINotifyPropertyChangedInterface]
    public class ReportDefinitionInfo : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        public ReportDefinitionInfo()
        {
            try
            {
                // Reports starts as an empty collection so callers can add entries right away. If
                // this throws, the exception goes to ErrorLog.WriteErrorLog and Reports stays
                // null.
                Reports = new ObservableCollection<ReportDetailsInfo>();
            }
            catch (Exception ex)
            {
                ErrorLog.WriteErrorLog(ex);
            }
        }

        public string ButtonText { get; set; }
        public string EnglishName { get; set; }
        public int ImageId { get; set; }
        public bool IsEnabled { get; set; }
        public string ReportDefinition { get; set; }
        public int ReportDefinitionID { get; set; }
        public string ReportDefinitionPath { get; set; }
        public ObservableCollection<ReportDetailsInfo> Reports { get; set; }

    }
}
