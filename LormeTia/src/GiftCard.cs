/*
 * Defines the gift card record, whose un-annotated and key properties are mapped for storage
 * through data annotations, while every [NotMapped] property carries display text, button state,
 * amounts, identifiers and transactions that other code fills in and that are never stored. Most
 * nullable numbers default to 0 and flags to false rather than null, so a freshly constructed card
 * has concrete values before anything is assigned.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Xml.Serialization;

using System.ComponentModel;


namespace LormeTia
{
    /// <summary>
    /// Exposes a PropertyChanged event so binding code can subscribe, but the properties are plain
    /// auto-properties with no logic of their own.
    /// </summary>
    public class GiftCard : INotifyPropertyChanged
    {  
        [Key]
        public int GiftCardID { get; set; }

        [StringLength(200)]
        public string GiftCardStripe { get; set; }

        /// <summary>
        /// A new card reads UserId as 0, not null, until a real user id is assigned.
        /// </summary>
        public int? UserId { get; set; } = 0;

        public bool? Disable { get; set; } = false;

        /// <summary>
        /// Stored as datetime2, which keeps the full .NET DateTime range and precision. Both this
        /// and Expires default to the moment the object is built.
        /// </summary>
        [Column(TypeName = "datetime2")]
        public DateTime? TimeDateStamp { get; set; } = DateTime.Now;

        [Column(TypeName = "datetime2")]
        public DateTime? Expires { get; set; } = DateTime.Now;

        public int? VoidBy { get; set; } = 0;

        public int? PinNumber { get; set; } = 0;

        [StringLength(200)]
        public string VoidReason { get; set; } = string.Empty;

        public int? GiftCardTypeID { get; set; } = 0;


        /// <summary>
        /// From here on, [NotMapped] values live only in memory, so anything shown from them must
        /// be recomputed after loading.
        /// </summary>
        [NotMapped]
        public string SummaryForeground { get; set; } = String.Empty;

        [NotMapped]
        public string SummaryForegroundColor { get; set; } = String.Empty;

        /// <summary>
        /// Used only as the starting value of DisableButtonIconPath, so every instance begins with
        /// the same path text.
        /// </summary>
        private const string disableButtonIconPath = "F1 M 50.672,20.5864L 55.4219,25.3364L 55.422,38.0031L 42.7553,38.0031L 38.0053,33.2531L 46.8578,33.2522C 44.6831,30.8224 41.5227,29.2932 38.0052,29.2932C 31.4459,29.2932 26.1285,34.6106 26.1285,41.1699C 26.1285,44.4495 27.4579,47.4187 29.6071,49.5679L 25.6881,53.4869C 22.5359,50.3347 20.5862,45.9799 20.5862,41.1698C 20.5862,31.5494 28.385,23.7507 38.0053,23.7507C 42.9966,23.7507 47.4975,25.8499 50.6734,29.2137L 50.672,20.5864 Z ";

        [NotMapped]
        public bool VoidGiftCardTransactionButtonVisible { get; set; } = false;

        [NotMapped]
        public bool UndoVoidGiftCardTransactionButtonVisible { get; set; } = false;

        [NotMapped]
        public string GiftCardTypeText { get; set; } = String.Empty;

        [NotMapped]
        public string SoldByUserName { get; set; } = String.Empty;

        [NotMapped]
        public string TimeDateStampText { get; set; } = String.Empty;

        [NotMapped]
        public string ExpiresText { get; set; } = String.Empty;

        [NotMapped]
        public int? SettleOrderId { get; set; } = 0;

        [NotMapped]
        public string DisableButtonText { get; set; } = String.Empty;

        [NotMapped]
        public string DisableButtonIconPath { get; set; } = disableButtonIconPath;

        [NotMapped]
        public string CardStatusText { get; set; } = String.Empty;

        /// <summary>
        /// Amounts are kept as numbers alongside separate formatted text properties; the two are
        /// not linked, so updating one leaves the other unchanged.
        /// </summary>
        [NotMapped]
        public double? StartAmount { get; set; } = 0;

        [NotMapped]
        public double? RemainingAmount { get; set; } = 0;

        [NotMapped]
        public string StartAmountText { get; set; } = String.Empty;

        [NotMapped]
        public string RemainingAmountText { get; set; } = String.Empty;

        [NotMapped]
        public double? SalesTotal { get; set; } = 0;

        [NotMapped]
        public string SalesTotalText { get; set; } = String.Empty;

        [NotMapped]
        public double? AddValueTotal { get; set; } = 0;

        [NotMapped]
        public string AddValueTotalText { get; set; } = String.Empty;

        [NotMapped]
        public string CardIDText { get; set; } = String.Empty;

        [NotMapped]
        public string GiftCardStripeText { get; set; } = String.Empty;


        /// <summary>
        /// Each new instance gets a fresh Guid, giving a row identifier separate from the integer
        /// GiftCardID; IsSynced starts false.
        /// </summary>
        public Guid RowGuid { get; set; } = System.Guid.NewGuid();

        public bool? IsSynced { get; set; } = false;

        [NotMapped]
        public string StoreId { get; set; } = String.Empty;

        [NotMapped]
        public string MerchantId { get; set; } = String.Empty;

        [NotMapped]
        public List<LormeTia.GiftCardTransaction> GiftCardTransactions { get; set; } = new List<GiftCardTransaction>();

        public event PropertyChangedEventHandler PropertyChanged;
    }


}
