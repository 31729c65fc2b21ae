/*
 * Pairs a string label with a double value, as a bindable object that implements
 * INotifyPropertyChanged.
 */
using System;
using PropertyChanged;
using System.ComponentModel;

namespace LormeTia
{
    public class StringDoubleValuePair : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        public String StringValue { get; set; }
        public Double DoubleValue { get; set; }
    }
}
