/*
 * Builds the phone layout's main buttons as a vertical stack of five, in a fixed order, where each
 * button's text comes from a different view-model property and all share one command and
 * parameter.
 */
using NormeVia.ViewModels.CreditCards;
using NormeVia.ViewModels.Base;
using Xamarin.Forms;

namespace LanviVel.Views.CreditCards
{
    public partial class CreditCardsMainButtonsView_Phone : ContentView
    {
        private View BuildMainButtons()
        {
            var buttons = new StackLayout();
            buttons.Children.Add(CreateMainButton(nameof(BaseViewModel.TT_ORDERDETAILS)));
            buttons.Children.Add(CreateMainButton(nameof(BaseViewModel.TT_SWIPECARD)));
            buttons.Children.Add(CreateMainButton(nameof(BaseViewModel.TT_KEYEDENTRY)));
            buttons.Children.Add(CreateMainButton(nameof(BaseViewModel.TT_DEBITSALE)));
            buttons.Children.Add(CreateMainButton(nameof(BaseViewModel.TT_VOICEAUTH)));
            return buttons;
        }

        /// <summary>
        /// Paths are plain property names resolved against the inherited BindingContext; a missing
        /// property leaves that value unset rather than throwing.
        /// </summary>
        private static Button CreateMainButton(string textPath)
        {
            var button = new Button();
            button.SetBinding(Button.CommandProperty, nameof(CreditCardsViewModel.MainButtonCommand));
            // Every button sends the same ChargeAmount, so the parameter alone does not identify
            // which button was pressed.
            button.SetBinding(Button.CommandParameterProperty, nameof(CreditCardsViewModel.ChargeAmount));
            button.SetBinding(Button.TextProperty, textPath);
            return button;
        }
    }
}
