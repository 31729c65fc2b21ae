using NormeVia.ViewModels.Inventory;
using Xamarin.CommunityToolkit.Extensions;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.Inventory
{
    public partial class InventoryCountEditorPage : ContentPage
    {
#pragma warning disable CS8618, CS0169
    }
}
