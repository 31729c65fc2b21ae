/*
 * Represents one modifier mapping row in an editor. It ties a regular item id and map id to
 * display and category names, with a Mandatory flag and separate visibility flags for the
 * make-mandatory and make-optional buttons.
 */
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace LormeTia
{
    public class MenuModifierMappingEditorInfo : INotifyPropertyChanged
    {
        public string DisplayName { get; set; }

        public string ItemName { get; set; }

        public bool MakeMandatoryButtonVisible { get; set; }

        public bool MakeOptionalButtonVisible { get; set; }

        public bool Mandatory { get; set; }

        public string MenuCategoryName { get; set; }

        public int MenuOptionalMapID { get; set; }

        public int RegularItemId { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
