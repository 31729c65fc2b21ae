using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using ZenraRexHelperStandard;
using ZenraRexHelperStandard.CommunityToolkitPopups;
using Xamarin.CommunityToolkit.ObjectModel;
using CommunityToolkit.Mvvm.ComponentModel;
using SyncFusionUtilities;
using LanviVel.Views.Settings;
using LanviVel.Helpers;
using LanviVel.Views.HistoricPOS;
using SettingsHelper;
using NormeVia;
using Microsoft.Extensions.DependencyInjection;
using NormeViaStandard;
using LanviVel.Views.EmailManager;
using LanviVel.Services;

namespace LanviVel.Views.Main;

[XamlCompilation(XamlCompilationOptions.Compile)]
public partial class MainPage_Phone : Xamarin.Forms.ContentPage
{
    /// <summary>
    /// Sets no BindingContext, so the compiled bindings, typed to MainWindowViewModel, show nothing
    /// until a view model is assigned.
    /// </summary>
    public MainPage_Phone()
    {
        // Creates the named elements, including the public grdLogin field, which stays null until
        // this has run.
        InitializeComponent();
    }
}
