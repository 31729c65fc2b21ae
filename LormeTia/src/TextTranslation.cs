/*
 * Pairs an English text with its foreign-language counterpart, as a bindable
 * INotifyPropertyChanged object.
 */
using System; 
using PropertyChanged; 
using System.ComponentModel; 
namespace LormeTia 
{ 
    public class TextTranslation : INotifyPropertyChanged 
    {
        public event PropertyChangedEventHandler PropertyChanged;
        public String EnglishText { get; set; }
        public String ForeignText { get; set; }
    }
}
