using System;
using NormeVia.ViewModels.Inventory;
using CommunityToolkit.Mvvm.DependencyInjection;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.Inventory;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class InventoryCountEditorPage : ContentPage {
    public InventoryCountEditorPage() {
        try {
            InitializeComponent();
            // Throws if the view model isn't registered.
            BindingContext = Ioc.Default.GetRequiredService<InventoryCountEditorPageViewModel>();
        }
        catch (Exception err) {
            // Swallowing the exception keeps the app running, but the page may show with a partial
            // layout or no binding context.
            Crashes.TrackError(err);
        }
    }
}
