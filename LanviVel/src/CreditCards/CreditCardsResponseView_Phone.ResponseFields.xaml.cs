/*
 * Builds the phone layout's response-field labels, binding each to a view-model property path and
 * to one shared text colour. The labels are made lazily from a fixed path list, so every
 * enumeration yields new instances.
 */
using System.Collections.Generic;
using NormeVia.ViewModels.CreditCards;

using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.CreditCards;

public partial class CreditCardsResponseView_Phone : ContentView
{
    /// <summary>
    /// Caption and value paths alternate for fields 1 to 8, giving 16 labels in this order.
    /// </summary>
    private static readonly string[] ResponseFieldBindingPaths =
    {
        nameof(CreditCardsViewModel.ResponseFieldText1),
        nameof(CreditCardsViewModel.ResponseFieldValue1),
        nameof(CreditCardsViewModel.ResponseFieldText2),
        nameof(CreditCardsViewModel.ResponseFieldValue2),
        nameof(CreditCardsViewModel.ResponseFieldText3),
        nameof(CreditCardsViewModel.ResponseFieldValue3),
        nameof(CreditCardsViewModel.ResponseFieldText4),
        nameof(CreditCardsViewModel.ResponseFieldValue4),
        nameof(CreditCardsViewModel.ResponseFieldText5),
        nameof(CreditCardsViewModel.ResponseFieldValue5),
        nameof(CreditCardsViewModel.ResponseFieldText6),
        nameof(CreditCardsViewModel.ResponseFieldValue6),
        nameof(CreditCardsViewModel.ResponseFieldText7),
        nameof(CreditCardsViewModel.ResponseFieldValue7),
        nameof(CreditCardsViewModel.ResponseFieldText8),
        nameof(CreditCardsViewModel.ResponseFieldValue8),
    };

    /// <summary>
    /// Nothing is created until enumerated. The bindings resolve against whatever BindingContext
    /// each label later receives.
    /// </summary>
    private static IEnumerable<Label> CreateResponseFieldLabels()
    {
        foreach (string path in ResponseFieldBindingPaths)
        {
            var label = new Label();
            // All labels bind to the same colour property.
            label.SetBinding(Label.TextColorProperty, nameof(CreditCardsViewModel.ResultsForegroundColor));
            label.SetBinding(Label.TextProperty, path);
            yield return label;
        }
    }
}
