/*
 * Builds the page from its XAML at run time, then sets the checkbox field by looking it up by name
 * in the loaded tree.
 */
#nullable enable
using LormeTia;

using NormeVia.ViewModels.Inventory;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.Inventory
{
    public partial class InventoryCountEditorPage : ContentPage
    {
        private void __InitComponentRuntime()
        {
            this.LoadFromXaml(typeof(InventoryCountEditorPage));

            // This lookup must come after LoadFromXaml, since the named element exists only once
            // the XAML has been loaded.
            ckResetToZero = this.FindByName<Syncfusion.XForms.Buttons.SfCheckBox>("ckResetToZero");
        }
    }
}
