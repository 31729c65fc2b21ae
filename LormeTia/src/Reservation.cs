/*
 * Describes one reservation record for storage through data annotations: [Key] marks ReservationId
 * as the primary key, the plain properties map to stored columns, and the [NotMapped] text and
 * index properties exist only in memory. It implements INotifyPropertyChanged through a protected
 * raise helper, so change notification goes out only when OnPropertyChanged is called by this
 * class or a subclass.
 */
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System;

namespace LormeTia
{
    /// <summary>
    /// The class is public and non-sealed, so subclasses can reach the protected OnPropertyChanged.
    /// </summary>
    public  class Reservation : INotifyPropertyChanged
    {
        [Key]
        public int            ReservationId { get; set; }
        public int            ReservationType { get; set; }
        public string         FirstName { get; set; }
        public string         LastName { get; set; }
        public int            CustomerId { get; set; }
        public int            Guests { get; set; }
        public int            Adults { get; set; }
        public int            Children { get; set; }
        public string         Phone { get; set; }
        public string         Email { get; set; }
        public string         Notes { get; set; }
        public string         Occasion { get; set; }
        public string         Section { get; set; }
        public int            SeatingChartId { get; set; }
        public int            PreAuthId { get; set; }
        public string         Pager { get; set; }
        public bool           Seated { get; set; }
        public bool           Confirmed { get; set; }
        public bool           Canceled { get; set; }
        public bool           NoShow { get; set; }
        public bool           Field1 { get; set; }
        public bool           Field2 { get; set; }
        public bool           Field3 { get; set; }
        public bool           Field4 { get; set; }
        /// <summary>
        /// These DateTime values are non-nullable, so a date that is never assigned reads as
        /// DateTime.MinValue rather than null.
        /// </summary>
        public DateTime       ReservationDate { get; set; }
        public DateTime       ConfirmedDateTime { get; set; }
        public DateTime       TimeDateStamp { get; set; }
        public DateTime       LastUpdated { get; set; }
        public int            UserId { get; set; }
        public bool           Archived { get; set; }
        public string         StoreId { get; set; }
        public bool           IsSynced { get; set; }
        public string         MerchantId { get; set; }
        /// <summary>
        /// No constructor here assigns RowGuid, unlike RevenueCenter, which generates one when it
        /// is created.
        /// </summary>
        public Guid           RowGuid { get; set; }

        /// <summary>
        /// Properties marked NotMapped are left out of the stored schema, and nothing in this class
        /// fills them, so each holds whatever a caller last assigned.
        /// </summary>
        [NotMapped]
        public string FullName { get; set; }
        [NotMapped]
        public string TimeDateStampText { get; set; }
        [NotMapped]
        public string ReservationDateText { get; set; }
        [NotMapped]
        public int Index { get; set; }
        [NotMapped]
        public string TimeElapsedText { get; set; }
        [NotMapped]
        public string SelectedFieldsText { get; set; }
        [NotMapped]
        public string GuestsText { get; set; }
        [NotMapped]
        public string AdultsText { get; set; }
        [NotMapped]
        public string ChildrenText { get; set; }
        [NotMapped]
        public string SeatingChartText { get; set; }
        [NotMapped]
        public string SeatingChartListText { get; set; }
        [NotMapped]
        public string TimeElapsedDescription { get; set; }
        [NotMapped]
        public string TimeElapsedBackground { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            // Copying the delegate to a local before the null test means that a handler removed on
            // another thread after the test cannot turn the call into a null invocation.
            var handler = PropertyChanged;
            if (handler != null)
                handler(this, eventArgs);
        }
    }
}
