/*
 * Builds the order info page and, once the XAML loads, runs the view model's guest check command.
 * Completing the order type text stores the matched or new type in the shared services' current
 * order, which is then handed to the shared view model.
 */
using System;
using System.Linq;
using LormeTia;
using NormeVia.ViewModels.OrderEntry;
using Syncfusion.XForms.Buttons;
using Syncfusion.XForms.ComboBox;
using Xamarin.CommunityToolkit.Extensions;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using LanviVel.Services;

namespace LanviVel.Views.OrderEntry
{
    public partial class OrderInfoPage : ContentPage
    {
        public OrderInfoPage()
        {
            _ = new AppContractConverter();
            InitializeComponent();

            FirstMethod();

            // Runs once at construction, so a binding context set later does not trigger it again.
            on_guestCheckButton_click();
        }
        private void FirstMethod()
        {
        }

        protected override void OnBindingContextChanged()
        {
            base.OnBindingContextChanged();
        }

        private void on_guestCheckButton_click()
        {
            // Does nothing unless the binding context is already an OrderEntryViewModel; the
            // command gets the property names of the current order and its subtotal.
            if (BindingContext is OrderEntryViewModel model)
                model.GuestCheckButtonCommand.Execute(new string[] {nameof(OrderEntryViewModel.CurrentOrderInfo), nameof(Ticket.SubTotal) });
        }
        private void OnTextCompleted(object sender, EventArgs e)
        {
            // Finds an existing order type whose code matches the typed text ignoring case; if
            // none matches, a new type is built from the typed text. A null code or text throws
            // here.
            var ac = cvOrderTypes.ItemsSource.Cast<OrderType>().FirstOrDefault(a =>
                a.OrderType1.ToLower().Equals(orderTypeTextBox.Text.ToLower())) ?? new OrderType
            {
                Description = orderTypeTextBox.Text,
                OrderType1 = orderTypeTextBox.Text
            };
            // Shows the matched type's own casing, so typing "dine" when "DINE" exists leaves
            // "DINE".
            orderTypeTextBox.Text = ac.OrderType1;
            CommonData.OrderEntryServices.CurrentOrderInfo.OrderType = ac;
            CommonData.OrderEntryViewModel.CurrentOrderInfo = CommonData.OrderEntryServices.CurrentOrderInfo;
        }
    }
}
