using LanviVel.Messaging;
using LormeTia;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CustomerInfo
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class CustomerInfoOrderHistoryView : ContentView
    {
        /// <summary>
        /// Takes the customer page's CustomerInfoViewModel as BindingContext.
        /// </summary>
        public CustomerInfoOrderHistoryView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The button's command (ReorderButtonCommand) has started the new order, which the
        /// desktop shows by OrderEntryVisible; the tablet shows it on its order entry page.
        /// </summary>
        private async void ReorderButton_Clicked(object sender, System.EventArgs e)
        {
            await ProcessMessage.ProcessXamarinPushMessage(StandardMessages.XamarinPageType.Orders);
        }
    }
}
