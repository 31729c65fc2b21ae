/*
 * A bindable record for a bar modifier button: its name, prep text, price, placement, colours,
 * image data, category filters and sync flag. Every property keeps its value in a private backing
 * field, and every setter passes through SetProperty, which raises PropertyChanged only when the
 * stored value actually changes. Data-annotation attributes add metadata: a key, length limits,
 * and the category and display text a property grid can show. Properties marked NotMapped carry
 * display or context values that a persistence mapper honouring that attribute will skip.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Runtime.CompilerServices;
namespace LormeTia
{
    public class BarOptional : INotifyPropertyChanged
    {
        private string barOptionalName;
        private string prepText;
        private int? buttonPosition;
        private int? visibility;
        private double? price;
        private bool? allCategories;
        private int? category1;
        private int? category2;
        private int? category3;
        private int? category4;
        private int? category5;
        private int barOptionalId;
        private int? revenueCenterId;
        private string erpId;
        private int? buttonImageId;
        private string language2;
        private string prepTextLanguage2;
        private string buttonBackground;
        private string buttonImagePathFill;
        private string buttonForeground;
        private int? imageType;
        private int? imagePathId;
        private byte[] bitmapImage;
        private string vectorImage;
        private Guid rowGuid;
        private bool? isSynced;
        private string priceDisplay;
        /// <summary>
        /// This is the only NotMapped backing string with an initial value. The other NotMapped
        /// strings start as null until something assigns them.
        /// </summary>
        private string quantityInStockDisplay = string.Empty;
        private string storeId;
        private string merchantId;
        private string buttonPathData;
        private string itemName;

        /// <summary>
        /// Defaults are assigned through the public setters, so each one passes through
        /// SetProperty. No handler can be attached yet, so no event reaches anyone. BarOptionalId
        /// is never set here and stays 0.
        /// </summary>
        public BarOptional()
        {
            this.BarOptionalName = string.Empty;
            this.PrepText = string.Empty;
            this.ButtonPosition = 1;
            this.Visibility = 2;
            this.Price = 0.00;
            // A new instance starts visible for all categories, and its five category slots hold 0
            // rather than null.
            this.AllCategories = true;
            this.Category1 = 0;
            this.Category2 = 0;
            this.Category3 = 0;
            this.Category4 = 0;
            this.Category5 = 0;
            this.ButtonImageId = 0;
            this.Language2 = string.Empty;
            this.PrepTextLanguage2 = string.Empty;
            // The colour defaults are plain colour-name strings. They go through the dn-prefixed
            // properties, which write the buttonBackground, buttonImagePathFill and
            // buttonForeground fields.
            this.dnButtonBackground = "DarkSlateGray";
            this.dnButtonImagePathFill = "White";
            this.dnButtonForeground = "White";
            this.dnImageType = 0;
            this.dnImagePathId = 0;
            this.ERPID = string.Empty;
            this.RevenueCenterId = 0;
            // Each construction draws a fresh Guid. Code that fills an instance from stored data
            // has to overwrite it through the setter to keep the stored identity.
            this.RowGuid = System.Guid.NewGuid();
            this.IsSynced = false;
        }

        /// <summary>
        /// StringLength is metadata only. The setter accepts a string of any length, so the limit
        /// applies only where a validator or mapper reads the attribute.
        /// </summary>
        [StringLength(50)]
        [Category("General Settings")]
        [Display(Name = "Item Name", Description = "")]
        public string BarOptionalName
        {
            get { return barOptionalName; }
            set { SetProperty(ref barOptionalName, value); }
        }

        [Category("General Settings")]
        [Display(Name = "Prep Text", Description = "Enter the text to print on the prep ticket and remote display")]
        [StringLength(50)]
        public string PrepText
        {
            get { return prepText; }
            set { SetProperty(ref prepText, value); }
        }

        [Category("General Settings")]
        [Display(Name = "Button Position", Description = "This value determines the order in which the order type will appear on the main screen. This value is ignored when menu items are ordered alphabetically.")]
        public int? ButtonPosition
        {
            get { return buttonPosition; }
            set { SetProperty(ref buttonPosition, value); }
        }

        [Category("General Settings")]
        [Display(Name = "Visibility", Description = "Select the button visibility on the order entry screen. The button can be visible, hidden, or act as a spacer to separate the surrounding buttons")]
        public int? Visibility
        {
            get { return visibility; }
            set { SetProperty(ref visibility, value); }
        }

        [Category("Pricing")]
        [Display(Name = "Price", Description = "Enter the regular item price. Vat tax users should include tax in the price.")]
        public double? Price
        {
            get { return price; }
            set { SetProperty(ref price, value); }
        }

        [Category("Menu Categories")]
        [Display(Name = "Display for all menu categories", Description = "Enable this setting to display the bar modifier for all bar menu categories")]
        public bool? AllCategories
        {
            get { return allCategories; }
            set { SetProperty(ref allCategories, value); }
        }

        [Category("Menu Categories")]
        [Display(Name = "Category 1", Description = "Select a bar menu category to display the bar modifier")]
        public int? Category1
        {
            get { return category1; }
            set { SetProperty(ref category1, value); }
        }

        [Category("Menu Categories")]
        [Display(Name = "Category 2", Description = "Select a bar menu category to display the bar modifier")]
        public int? Category2
        {
            get { return category2; }
            set { SetProperty(ref category2, value); }
        }

        [Category("Menu Categories")]
        [Display(Name = "Category 3", Description = "Select a bar menu category to display the bar modifier")]
        public int? Category3
        {
            get { return category3; }
            set { SetProperty(ref category3, value); }
        }

        [Category("Menu Categories")]
        [Display(Name = "Category 4", Description = "Select a bar menu category to display the bar modifier")]
        public int? Category4
        {
            get { return category4; }
            set { SetProperty(ref category4, value); }
        }

        [Category("Menu Categories")]
        [Display(Name = "Category 5", Description = "Select a bar menu category to display the bar modifier")]
        public int? Category5
        {
            get { return category5; }
            set { SetProperty(ref category5, value); }
        }

        /// <summary>
        /// ReadOnly(true) affects only tools that read it, such as a property grid. The setter
        /// stays public and raises PropertyChanged like every other property.
        /// </summary>
        [Key]
        [ReadOnly(true)]
        [Category("Reporting")]
        [Display(Name = "Id", Description = "Read-only unique identifier used for custom sql queries and reports")]
        public int BarOptionalId
        {
            get { return barOptionalId; }
            set { SetProperty(ref barOptionalId, value); }
        }

        [Category("Reporting")]
        [Display(Name = "Revenue Center", Description = "Select the revenue center. The revenue center on used for various reports to summarize sales by revenue center.")]
        public int? RevenueCenterId
        {
            get { return revenueCenterId; }
            set { SetProperty(ref revenueCenterId, value); }
        }

        /// <summary>
        /// Unlike the properties above, this one puts its help text in a separate Description
        /// attribute rather than in Display's Description.
        /// </summary>
        [Category("Reporting")]
        [Display(Name = "ERP ID")]
        [StringLength(32)]
        [Description("32-character field that can be used for ERP or custom business interfaces")]
        public string ERPID
        {
            get { return erpId; }
            set { SetProperty(ref erpId, value); }
        }

        /// <summary>
        /// This property and those after it have no Category or Display attributes, so a property
        /// grid groups and labels them by default.
        /// </summary>
        public int? ButtonImageId
        {
            get { return buttonImageId; }
            set { SetProperty(ref buttonImageId, value); }
        }

        [StringLength(64)]
        public string Language2
        {
            get { return language2; }
            set { SetProperty(ref language2, value); }
        }

        [StringLength(64)]
        public string PrepTextLanguage2
        {
            get { return prepTextLanguage2; }
            set { SetProperty(ref prepTextLanguage2, value); }
        }

        [StringLength(50)]
        public string dnButtonBackground
        {
            get { return buttonBackground; }
            set { SetProperty(ref buttonBackground, value); }
        }

        [StringLength(50)]
        public string dnButtonImagePathFill
        {
            get { return buttonImagePathFill; }
            set { SetProperty(ref buttonImagePathFill, value); }
        }

        [StringLength(50)]
        public string dnButtonForeground
        {
            get { return buttonForeground; }
            set { SetProperty(ref buttonForeground, value); }
        }

        public int? dnImageType
        {
            get { return imageType; }
            set { SetProperty(ref imageType, value); }
        }

        public int? dnImagePathId
        {
            get { return imagePathId; }
            set { SetProperty(ref imagePathId, value); }
        }

        /// <summary>
        /// The default equality check compares arrays by reference. Assigning a new array with
        /// identical bytes raises PropertyChanged, while changing bytes inside the current array
        /// raises nothing.
        /// </summary>
        public byte[] BitmapImage
        {
            get { return bitmapImage; }
            set { SetProperty(ref bitmapImage, value); }
        }

        public string VectorImage
        {
            get { return vectorImage; }
            set { SetProperty(ref vectorImage, value); }
        }

        public Guid RowGuid
        {
            get { return rowGuid; }
            set { SetProperty(ref rowGuid, value); }
        }

        public bool? IsSynced
        {
            get { return isSynced; }
            set { SetProperty(ref isSynced, value); }
        }

        /// <summary>
        /// Nothing in this class derives this text from Price. It keeps whatever a caller last
        /// assigned, even after Price changes.
        /// </summary>
        [NotMapped]
        public string PriceDisplay
        {
            get { return priceDisplay; }
            set { SetProperty(ref priceDisplay, value); }
        }

        [NotMapped]
        public string QuantityInStockDisplay
        {
            get { return quantityInStockDisplay; }
            set { SetProperty(ref quantityInStockDisplay, value); }
        }

        [NotMapped]
        public string StoreId
        {
            get { return storeId; }
            set { SetProperty(ref storeId, value); }
        }

        [NotMapped]
        public string MerchantId
        {
            get { return merchantId; }
            set { SetProperty(ref merchantId, value); }
        }

        [NotMapped]
        public string ButtonPathData
        {
            get { return buttonPathData; }
            set { SetProperty(ref buttonPathData, value); }
        }

        [NotMapped]
        public string ItemName
        {
            get { return itemName; }
            set { SetProperty(ref itemName, value); }
        }

        /// <summary>
        /// Every property change is raised through this one event, with the property's own name as
        /// the argument.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// The method is protected so a derived class can raise the event. SetProperty itself is
        /// private, though, so derived setters cannot reuse its equality check.
        /// </summary>
        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            // Copying the delegate to a local means the null check and the invoke use the same
            // delegate. A concurrent unsubscribe between the two steps then cannot cause a null
            // call.
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null)
            {
                handler.Invoke(this, eventArgs);
            }
        }

        /// <summary>
        /// CallerMemberName fills propertyName with the name of the calling setter. For example,
        /// the Price setter yields "Price", and the setter that writes buttonBackground yields
        /// "dnButtonBackground", not the field name.
        /// </summary>
        private void SetProperty<T>(ref T field, T value, [CallerMemberName] string propertyName = null)
        {
            // EqualityComparer<T>.Default compares value types, nullables and strings by value, so
            // null against null counts as equal. Setting Price to 0.00 when it already holds 0.00
            // returns here without raising an event.
            if (EqualityComparer<T>.Default.Equals(field, value))
            {
                return;
            }
            // The field is written before the event fires. Handlers that read the property back
            // therefore see the new value.
            field = value;
            OnPropertyChanged(new PropertyChangedEventArgs(propertyName));
        }
    }
}
