using System;
using Xamarin.Forms;
using Microsoft.AppCenter.Crashes;
using Xamarin.Forms.Xaml;
using LormeTia;
using NormeVia;
using NormeVia.ViewModels.Base;
using Xamarin.CommunityToolkit.UI.Views.Options;
using Xamarin.Essentials;

namespace LanviVel.Views.Login
{
    /// <summary>
    /// SettingsEditor page to view and update Application Settings
    /// </summary>
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class SettingsEditor : ContentPage
    {
        SettingsEditorViewModel viewModel
        {
            get
            {
                // The cast throws if BindingContext is another type. If BindingContext is null,
                // this returns null, and the selection handler then fails when it dereferences it.
                return (SettingsEditorViewModel)this.BindingContext;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Login.SettingsEditor" /> class.
        /// </summary>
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

        /// <summary>
        /// Set Segmented control selected index changed to write appropriate description to settings
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SegmentedControl_SelectedIndexChanged(object sender, Syncfusion.XForms.Buttons.SelectionChangedEventArgs e)
        {
            // Segment 0 stores TT_SETTINGS and every other index stores TT_AUTOMATIC, so adding a
            // third segment would also map to TT_AUTOMATIC.
            viewModel.AppTheme.AppThemeDark = e.NewValue == 0 ? viewModel.TT_SETTINGS : viewModel.TT_AUTOMATIC;
        }

        /// <summary>
        /// Close leaves the page as Back does (its command only hides the login view's settings icons).
        /// </summary>
        private async void Close_Clicked(object sender, EventArgs e)
        {
            await LanviVel.Services.PagesFactory.PopAsync();
        }
    }
}
