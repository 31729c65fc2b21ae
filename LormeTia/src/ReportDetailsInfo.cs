/*
 * Holds one report entry's button text and English text. The woven notify attribute raises
 * PropertyChanged on each set.
 */
using System.ComponentModel;
using PropertyChanged;

namespace LormeTia
{
    [AddINotifyPropertyChangedInterface]
    public class ReportDetailsInfo : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        public string ButtonText { get; set; }
        public string EnglishText { get; set; }
    }
}
