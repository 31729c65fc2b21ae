/*
 * Builds the page from its compiled XAML and binds it to a view model from the app's service
 * container, reporting any failure to App Center.
 */
using System;
using Xamarin.CommunityToolkit.Extensions;
using Xamarin.CommunityToolkit.UI.Views;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using Syncfusion.XForms.ComboBox;
using Syncfusion.DataSource;
using Syncfusion.XForms.Buttons;
using zxing = ZXing;
using ZXing.Net.Mobile.Forms;
using Syncfusion.SfNumericUpDown.XForms;
using Syncfusion.ListView.XForms;
using Syncfusion.XForms.PopupLayout;
using Microsoft.AppCenter.Crashes;
using CommunityToolkit.Mvvm.DependencyInjection;
using NormeVia.ViewModels.Inventory;

namespace LanviVel.Views.Inventory
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class InventoryShrinkageEditorPage : ContentPage
    {
        public InventoryShrinkageEditorPage()
        {
            try
            {
                InitializeComponent();
                // GetRequiredService throws if the view model type is not registered; the catch
                // then leaves the page without a binding context.
                this.BindingContext = Ioc.Default.GetRequiredService<InventoryShrinkageEditorPageViewModel>();
            }
            catch (Exception ex)
            {
                // The error is only tracked, so construction still returns a page, possibly
                // without content or bindings.
                Crashes.TrackError(ex);
            }
        }
    }
}
