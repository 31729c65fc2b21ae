/*
 * Lets a phone page edit four text fields of the view model's Discount: name, calculation-amount
 * description, items-per-order description and current GUID. Each of four entries writes its
 * trimmed text into the matching Discount property when it loses focus. Four
 * UpdateTextOnPropertyChangedBehavior instances map between the same properties and entry text,
 * keyed by property name. The binding context must stay a DiscountsVM, since every handler and
 * behavior casts it. A messenger registration turns a completion message carrying the empty GUID
 * text into the DiscountCompleted event.
 */
using LormeTia;
using LanviVel.Utilities;
using NormeVia;
using CommunityToolkit.Mvvm.Messaging;
using Microsoft.Extensions.DependencyInjection;
using System;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry
{
    public partial class DiscountsPage_Phone : ContentPage
    {
        public DiscountsPage_Phone()
        {
            InitializeComponent();
            // The page's view model is a new DiscountsVM built around one resolved from
            // App.ServiceProvider; GetService yields null when no DiscountsVM is registered, and
            // the constructor then receives that null.
            this.BindingContext = new DiscountsVM(App.ServiceProvider.GetService<DiscountsVM>());

            // Removing each handler before adding it keeps exactly one subscription per entry, so
            // one focus change writes its property once.
            entryDiscountName.Unfocused -= EntryDiscountName_Unfocused;
            entryDiscountName.Unfocused += EntryDiscountName_Unfocused;

            entryDiscountCalcDescription.Unfocused -= EntryDiscountCalcDescription_Unfocused;
            entryDiscountCalcDescription.Unfocused += EntryDiscountCalcDescription_Unfocused;

            entryDiscountItemsPerOrderDescription.Unfocused -= EntryDiscountItemsPerOrderDescription_Unfocused;
            entryDiscountItemsPerOrderDescription.Unfocused += EntryDiscountItemsPerOrderDescription_Unfocused;

            entryCurrentDiscountGuid.Unfocused -= EntryCurrentDiscountGuid_Unfocused;
            entryCurrentDiscountGuid.Unfocused += EntryCurrentDiscountGuid_Unfocused;

            
            // For a Discount, the composer returns the property value paired with true, otherwise
            // default, which is (null, false); the extractor writes text back only when the target
            // is a Discount. TrackedElement captures the Discount instance the view model holds at
            // this moment, whereas the Unfocused handlers read the view model's Discount afresh
            // each time they run.
            BehaviorDiscountCalculationItemDescription = new UpdateTextOnPropertyChangedBehavior<Discount>()
            {
                TextComposerFunc = e => e is Discount x ? (x.DiscountName, true) : default,
                DataExtractFunc = (e, r) => { if (e is Discount x) x.DiscountName = r; },
                DataExtractFunc2 = (e) => e,
                Element = entryDiscountName,
                TrackedElement = ((DiscountsVM)this.BindingContext).Discount,
                TrackedProperty = nameof(Discount.DiscountName)
            };

            BehaviorDiscountCalculationAmountDescription = new UpdateTextOnPropertyChangedBehavior<Discount>()
            {
                TextComposerFunc = e => e is Discount x ? (x.DiscountCalculationAmountDescription, true) : default,
                DataExtractFunc = (e, r) => { if (e is Discount x) x.DiscountCalculationAmountDescription = r; },
                DataExtractFunc2 = (e) => e,
                Element = entryDiscountCalcDescription,
                TrackedElement = ((DiscountsVM)this.BindingContext).Discount,
                TrackedProperty = nameof(Discount.DiscountCalculationAmountDescription)
            };

            BehaviorDiscountItemPerOrderDescription = new UpdateTextOnPropertyChangedBehavior<Discount>()
            {
                TextComposerFunc = e => e is Discount x ? (x.DiscountItemsPerOrderDescription, true) : default,
                DataExtractFunc = (e, r) => { if (e is Discount x) x.DiscountItemsPerOrderDescription = r; },
                DataExtractFunc2 = (e) => e,
                Element = entryDiscountItemsPerOrderDescription,
                TrackedElement = ((DiscountsVM)this.BindingContext).Discount,
                TrackedProperty = nameof(Discount.DiscountItemsPerOrderDescription)
            };


            BehaviorCurrentDiscountGuid = new UpdateTextOnPropertyChangedBehavior<Discount>()
            {
                TextComposerFunc = e => e is Discount x ? (x.CurrentDiscountGuid, true) : default,
                DataExtractFunc = (e, r) => { if (e is Discount x) x.CurrentDiscountGuid = r; },
                DataExtractFunc2 = (e) => e,
                Element = entryCurrentDiscountGuid,
                TrackedElement = ((DiscountsVM)this.BindingContext).Discount,
                TrackedProperty = nameof(Discount.CurrentDiscountGuid)
            };
           

            entryDiscountName.Behaviors.Add(BehaviorDiscountCalculationItemDescription);
            entryDiscountName.Behaviors.Add(BehaviorDiscountCalculationAmountDescription);
            entryDiscountName.Behaviors.Add(BehaviorDiscountItemPerOrderDescription); 
            entryDiscountName.Behaviors.Add(BehaviorCurrentDiscountGuid);
           


            // Registers this page as recipient for string messages sent on the DISCOUNT_COMPLETED
            // token.
            WeakReferenceMessenger.Default.Register<string, string>(this, EventKeys.DISCOUNT_COMPLETED, (r, m) =>
            {
                // Only the empty GUID text, "00000000-0000-0000-0000-000000000000", raises the
                // event; any other string on this token is ignored.
                if (m == Guid.Empty.ToString())
                {
                    // The null-conditional call makes a matching message with no subscribers a
                    // no-op.
                    DiscountCompleted?.Invoke();
                }
            });
        }

        /// <summary>
        /// Raised without arguments from the messenger callback, so subscribers learn only that
        /// completion happened.
        /// </summary>
        public new event Action DiscountCompleted;
        /// <summary>
        /// Each behavior is tied to one Discount property through the name given in its
        /// TrackedProperty.
        /// </summary>
        UpdateTextOnPropertyChangedBehavior<Discount> BehaviorDiscountCalculationItemDescription;
        UpdateTextOnPropertyChangedBehavior<Discount> BehaviorDiscountCalculationAmountDescription;
        UpdateTextOnPropertyChangedBehavior<Discount> BehaviorDiscountItemPerOrderDescription;
        UpdateTextOnPropertyChangedBehavior<Discount> BehaviorCurrentDiscountGuid;

        /// <summary>
        /// Copies the trimmed text, or null when the entry's Text is null, when focus leaves.
        /// The other three handlers behave the same way.
        /// </summary>
        void EntryDiscountName_Unfocused(object sender, FocusEventArgs e)
        {
            ((DiscountsVM)this.BindingContext).Discount.DiscountName = entryDiscountName.Text?.Trim();
        }

        void EntryDiscountCalcDescription_Unfocused(object sender, FocusEventArgs e)
        {
            ((DiscountsVM)this.BindingContext).Discount.DiscountCalculationAmountDescription = entryDiscountCalcDescription.Text?.Trim();
        }

        void EntryDiscountItemsPerOrderDescription_Unfocused(object sender, FocusEventArgs e)
        {
            ((DiscountsVM)this.BindingContext).Discount.DiscountItemsPerOrderDescription = entryDiscountItemsPerOrderDescription.Text?.Trim();
        }

        /// <summary>
        /// The GUID is stored as trimmed text and never parsed, so an entry holding "  abc " stores
        /// "abc" and one holding only spaces stores an empty string.
        /// </summary>
        void EntryCurrentDiscountGuid_Unfocused(object sender, FocusEventArgs e)
        {
            ((DiscountsVM)this.BindingContext).Discount.CurrentDiscountGuid = entryCurrentDiscountGuid.Text?.Trim();
        }
    }
    
}
