/*
 * Holds one bar tab as an observable, database-mapped object. The CommunityToolkit source
 * generator turns each private [ObservableProperty] field into a public property that raises
 * change notifications. [INotifyPropertyChanged] supplies the notification plumbing, because the
 * class derives from nothing. Attributes written with the property: target land on those generated
 * properties, which is where the data-annotation mapping reads them. Everything from StoreId down
 * is NotMapped, so it is kept in memory for display and totals rather than stored as a column.
 */
#nullable enable
namespace LormeTia {
    using System;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Runtime.Serialization;
    using CommunityToolkit.Mvvm.ComponentModel;

    [INotifyPropertyChanged]
    public partial class BarTab {

        /// <summary>
        /// The constructor assigns through the generated properties, so every new tab starts with
        /// its own RowGuid and IsSynced set to false rather than null.
        /// </summary>
        public BarTab() {
            this.RowGuid = Guid.NewGuid();
            this.IsSynced = false;
        }


        /// <summary>
        /// Placing Key on the generated BarTabId property, not on this private field, is what makes
        /// it the entity key.
        /// </summary>
        [ObservableProperty]
        [property: Key]
        private int barTabId;


        // Trigger onPropertyChanged
        [ObservableProperty]
        private double? amount;
        
        [ObservableProperty]
        private double? barTabNumber;

        [ObservableProperty]
        private int? ticketId;

        [ObservableProperty]
        private bool? hide;

        [ObservableProperty]
        private int? preAuthTransactionId;

        /// <summary>
        /// This caps CustomerName at 50 characters for validation and for the mapped column size.
        /// </summary>
        [ObservableProperty]
        [property: StringLength(50)]
        private string? customerName;

        /// <summary>
        /// This requests the SQL Server datetime2 type instead of the default mapping.
        /// </summary>
        [ObservableProperty]
        [property: Column(TypeName = "datetime2")]
        private DateTime? timeDateStamp;

        /// <summary>
        /// RowGuid is a non-nullable Guid, unlike the nullable fields around it, and the
        /// constructor always fills it.
        /// </summary>
        [ObservableProperty]
        private Guid rowGuid;
        
        [ObservableProperty]
        private bool? isSynced;
        
        /// <summary>
        /// NotMapped keeps StoreId out of the table, and the same applies to every field below it.
        /// </summary>
        [ObservableProperty]
        [property: NotMapped]
        private string? storeId;
        
        [ObservableProperty]
        [property: NotMapped]
        private string? merchantId;
        
        [ObservableProperty]
        [property: NotMapped]
        private string? amountText;
        
        [ObservableProperty]
        [property: NotMapped]
        private Enums.eBarTabTypeID barTabTypeID;
        
        [ObservableProperty]
        [property: NotMapped]
        private string? barTabTypeText;
        
        [ObservableProperty]
        [property: NotMapped]
        private string? dateTimeText;
        
        [ObservableProperty]
        [property: NotMapped]
        private double deliveryCharge;
        
        [ObservableProperty]
        [property: NotMapped]
        private double discount;
        
        [ObservableProperty]
        [property: NotMapped]
        private double gratuityAmount;
        
        [ObservableProperty]
        [property: NotMapped]
        private string? limitText;
        
        [ObservableProperty]
        [property: NotMapped]
        private string? orderIdText;
        
        [ObservableProperty]
        [property: NotMapped]
        private double orderTotal;
        
        /// <summary>
        /// IgnoreDataMember also leaves these two row heights out of data-contract serialization,
        /// which the other unmapped values are not excluded from.
        /// </summary>
        [ObservableProperty]
        [property: NotMapped]
        [property: IgnoreDataMember]
        private double overrideButtonCaptionRowHeight;
        
        [ObservableProperty]
        [property: NotMapped]
        [property: IgnoreDataMember]
        private double preAuthOverrideWarningRowHeight;
        
        [ObservableProperty]
        [property: NotMapped]
        private string? serverText;
        
        [ObservableProperty]
        [property: NotMapped]
        private bool settled;
        
        [ObservableProperty]
        [property: NotMapped]
        private string? settledText;
        
        [ObservableProperty]
        [property: NotMapped]
        private double subtotal;
        
        [ObservableProperty]
        [property: NotMapped]
        private double surchargeAmount;
        
        [ObservableProperty]
        [property: NotMapped]
        private double tax1;
        
        [ObservableProperty]
        [property: NotMapped]
        private double tax2;
        
        [ObservableProperty]
        [property: NotMapped]
        private double tax3;
        
        [ObservableProperty]
        [property: NotMapped]
        private double taxTotal;
        
        [ObservableProperty]
        [property: NotMapped]
        private int userId;
    }
}
