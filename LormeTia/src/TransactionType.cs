/*
 * Describes one payment method as an Entity Framework style row. Mapped columns hold its button
 * text, sort position, drawer and visibility flags, and optional currency and text fields. Members
 * marked [NotMapped] carry display state that is never stored. The constructor gives every new
 * instance a fresh RowGuid and sets IsSynced to false, so an object made in memory has an identity
 * apart from the database key TransactionTypeId. The data-annotation attributes supply display
 * names, help text and 50-character limits for editing and validation.
 */
using PropertyChanged;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Runtime.Serialization;

namespace LormeTia
{
    public class TransactionType : INotifyPropertyChanged
    {

        public TransactionType()
        {
            // A new GUID per instance, so two unsaved rows can be told apart while
            // TransactionTypeId is still 0.
            RowGuid = System.Guid.NewGuid();
            // Starts as false rather than null, so a freshly built row reads as explicitly not
            // synced.
            IsSynced = false;
        }

        /// <summary>
        /// Declared to satisfy INotifyPropertyChanged; the auto-property setters below don't raise
        /// it themselves.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        #region Properties

        [StringLength(50)]
        [ReadOnly(true)]
        [Display(Name = "Description")]
        [Description("Read-only value used to describe the payment method")]
        public string Description { get; set; }

        /// <summary>
        /// C# forbids a member named the same as its enclosing class, so the property is
        /// TransactionType1 and this attribute maps it back to the TransactionType column.
        /// </summary>
        [Column("TransactionType")]
        [StringLength(50)]
        [Display(Name = "Button Text")]
        [Description("Enter a description of the payment method to appear on the button and reports")]
        public string TransactionType1 { get; set; }

        [Display(Name = "Button Position")]
        [Description("Select the button sort order used to display the button on the settle screen payment methods list")]
        public int? ButtonPosition { get; set; }

        [Display(Name = "Open Cash Drawer")]
        [Description("Check the box to open the cash drawer after the transaction is submitted")]
        public bool? OpenDrawer { get; set; }

        [Display(Name = "Disable")]
        [Description("Check the box to hide the button on the settle screen payment methods list")]
        public bool? Disable { get; set; }

        [Display(Name = "Currency Field Enabled")]
        [Description("Display the currency field on the custom payment method screen. This field is typically used for a gratuity or service charge.")]
        public bool CurrencyFieldEnabled { get; set; }

        [StringLength(50)]
        [Display(Name = "Currency Field Description")]
        [Description("Enter the text to display to the left of the currency field")]
        public string CurrencyFieldDescription { get; set; }

        [Display(Name = "Add Currency Field To Total")]
        [Description("Automatically add currency field value to total")]
        public bool AddCurrencyFieldToTotal { get; set; }

        [Display(Name = "Text Field Enabled")]
        [Description("Display the text field on the custom payment method screen")]
        public bool TextFieldEnabled { get; set; }

        [StringLength(50)]
        [Display(Name = "Text Field Description")]
        [Description("Enter the text to display to the left of the text field")]
        public string TextFieldDescription { get; set; }

        [Display(Name = "Image Only")]
        [Description("Display only the image on the button and hide the text")]
        public bool ButtonImageOnly { get; set; }

        /// <summary>
        /// Primary key; ReadOnly keeps it from being edited in property editors that honor the
        /// attribute.
        /// </summary>
        [DisplayName("Id")]
        [Key]
        [ReadOnly(true)]
        [Description("Read-only unique identifier used for custom sql queries and reports")]
        public int TransactionTypeId { get; set; }

        public string ButtonIcon { get; set; }
        public System.Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }
        
        [NotMapped]
        public bool ButtonVisible { get; set; }
        /// <summary>
        /// Unlike StoreId on the ui* button types, this one has no [NotMapped] and is stored as a
        /// column.
        /// </summary>
        public string StoreId { get; set; }

        [NotMapped]
        public string MerchantId { get; set; }

        [NotMapped]
        public string ForegroundColorEditor { get; set; }

        [NotMapped]
        public string BackgroundColor { get; set; }

        /// <summary>
        /// Neither stored nor written by serializers that honor IgnoreDataMember.
        /// </summary>
        [NotMapped]
        [IgnoreDataMember]
        public bool HasPermission { get; set; }

        #endregion Properties

    }
}
