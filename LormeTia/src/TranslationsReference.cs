/*
 * Groups a language id with an observable list of translations, which the constructor creates
 * empty so it starts non-null.
 */
using System.Collections.ObjectModel;

namespace LormeTia
{
    public class TranslationsReference
    {
        public TranslationsReference()
        {
            Transations = new ObservableCollection<EnglishForeignTranslation>();
        }

        public int LanguageID { get; set; }

        public ObservableCollection<EnglishForeignTranslation> Transations { get; set; }
    }
}
