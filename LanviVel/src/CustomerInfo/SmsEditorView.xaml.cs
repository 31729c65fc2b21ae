using CommunityToolkit.Mvvm.DependencyInjection;
using NormeVia;
using NormeVia.ViewModels.SmsEditor;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CustomerInfo
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class SmsEditorView : ContentView
    {
        /// <summary>
        /// Binds the SMS editor's view model, and shows while MainWindowViewModel.SmsEditorVisible
        /// is on, as the code that opens and closes the editor sets it.
        /// </summary>
        public SmsEditorView()
        {
            InitializeComponent();
            BindingContext = Ioc.Default.GetRequiredService<SmsEditorViewModel>();
            SetBinding(IsVisibleProperty, new Binding(nameof(MainWindowViewModel.SmsEditorVisible), source: Ioc.Default.GetRequiredService<MainWindowViewModel>()));
        }
    }
}
