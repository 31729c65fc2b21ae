/*
 * Pairs an integer SMS method ID with its description, as a bindable object that implements
 * INotifyPropertyChanged.
 */
using System;
using System.ComponentModel;
using PropertyChanged;
using System.ComponentModel.DataAnnotations;
using SettingsHelpers;

namespace LormeTia
{
    public class SMSMethod : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        public String SMSMethodDescription { get; set; }
        public Int32 SMSMethodID { get; set; }
    }
}
