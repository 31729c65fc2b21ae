using System;
using Xamarin.Forms;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.Login
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class SettingsEditor : ContentPage
    {
        public SettingsEditor()
        {
            // Any failure in layout or view model lookup is reported and swallowed, so the page
            // still opens, possibly with no binding context.
            try
            {
                InitializeComponent();
                // GetRequiredService throws if SettingsEditorViewModel is not registered.
                BindingContext = CommunityToolkit.Mvvm.DependencyInjection.Ioc.Default.GetRequiredService<NormeVia.SettingsEditorViewModel>();
            }
            catch (Exception ex)
            {
                Crashes.TrackError(ex);
            }
        }
    }
}
