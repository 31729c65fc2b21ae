/*
 * Builds part of the credit card response view in code by appending labels to a layout that the
 * caller supplies. Each label's text is bound by property name to the view model, and most labels
 * also bind their color to one shared results color property. The bindings resolve against the
 * BindingContext the labels inherit from the layout.
 */
using Xamarin.Forms.Xaml;
using Xamarin.Forms;
using NormeVia.ViewModels.CreditCards;
using Xamarin.CommunityToolkit.Extensions;
using Syncfusion.SfNumericTextBox.XForms;
using NormeVia.ViewModels;

// contentView

namespace LanviVel.Views.CreditCards
{
    public partial class CreditCardsResponseView : ContentView
    {
        /// <summary>
        /// Labels appear in the order they are added here, as text and value pairs, so reordering
        /// these calls reorders the display.
        /// </summary>
        private void AddResponseFieldLabels(Layout<View> layout)
        {
            layout.Children.Add(CreateResponseLabel(nameof(CreditCardsViewModel.ResponseFieldText2), true));
            layout.Children.Add(CreateResponseLabel(nameof(CreditCardsViewModel.ResponseFieldText2), false));
            layout.Children.Add(CreateResponseLabel(nameof(CreditCardsViewModel.ResponseFieldValue2), true));

            layout.Children.Add(CreateResponseLabel(nameof(CreditCardsViewModel.ResponseFieldText3), true));
            layout.Children.Add(CreateResponseLabel(nameof(CreditCardsViewModel.ResponseFieldValue3), true));

            layout.Children.Add(CreateResponseLabel(nameof(CreditCardsViewModel.ResponseFieldText4), true));
            layout.Children.Add(CreateResponseLabel(nameof(CreditCardsViewModel.ResponseFieldValue4), true));

            layout.Children.Add(CreateResponseLabel(nameof(CreditCardsViewModel.ResponseFieldText5), true));
            layout.Children.Add(CreateResponseLabel(nameof(CreditCardsViewModel.ResponseFieldValue5), true));

            layout.Children.Add(CreateResponseLabel(nameof(CreditCardsViewModel.ResponseFieldText6), true));
            layout.Children.Add(CreateResponseLabel(nameof(CreditCardsViewModel.ResponseFieldValue6), true));

            layout.Children.Add(CreateResponseLabel(nameof(CreditCardsViewModel.ResponseFieldText7), true));
            layout.Children.Add(CreateResponseLabel(nameof(CreditCardsViewModel.ResponseFieldValue7), true));

            layout.Children.Add(CreateResponseLabel(nameof(CreditCardsViewModel.ResponseFieldText8), true));
            layout.Children.Add(CreateResponseLabel(nameof(CreditCardsViewModel.ResponseFieldValue8), true));

            layout.Children.Add(CreateResponseLabel(nameof(CreditCardsViewModel.ResponseFieldText9), true));
        }

        /// <summary>
        /// The path is a property name on the binding context, not a display value; nameof keeps it
        /// tied to the real property.
        /// </summary>
        private static Label CreateResponseLabel(string path, bool useResultsColor)
        {
            var label = new Label();
            // With no explicit source, this binding follows whatever BindingContext the label
            // inherits and updates when that context changes.
            label.SetBinding(Label.TextProperty, path);
            // When this flag is false, the label keeps its default text color.
            if (useResultsColor)
                label.SetBinding(Label.TextColorProperty, nameof(CreditCardsViewModel.ResultsForegroundColor));
            return label;
        }
    }
}
