/*
 * Carries one event row that ties a ticket id, an order status id and a user id to notes and a
 * timestamp, together with a row GUID and a sync flag. Setters store values directly with no
 * comparison and no PropertyChanged call, so bound views see changes only when they read a
 * property again. The constructor assigns a fresh RowGuid and sets IsSynced to false; every other
 * field keeps its default until assigned.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class OrderEvent : INotifyPropertyChanged
    {

        private int _id;
        private int _ticketId;
        private int _orderStatusId;
        private int _userId;
        /// <summary>
        /// Starts empty so Notes reads as an empty string on a new instance; the setter still
        /// accepts null.
        /// </summary>
        private string _notes = string.Empty;
        private DateTime _timeDateStamp;
        private Guid _rowGuid;
        private bool? _isSynced;
        private string _storeId;
        private string _merchantId;

        /// <summary>
        /// Id, TicketId, OrderStatusId and UserId stay 0 and TimeDateStamp stays at DateTime's
        /// default value until a caller assigns them.
        /// </summary>
        public OrderEvent()
        {
            this.RowGuid = Guid.NewGuid();
            this.IsSynced = false;
        }

        /// <summary>
        /// Primary key identity <br></br> Full: ReadWrite
        /// </summary>
        [Key]
        public int Id
        {
            // Marked as key; the setter accepts any value, and a new instance holds 0.
            get
            {
                return _id;
            }
            set
            {
                _id = value;

            }
        }

        /// <summary>
        ///  <br></br> Full: ReadWrite
        /// </summary>
        public int TicketId
        {
            get
            {
                return _ticketId;
            }
            set
            {
                _ticketId = value;

            }
        }

        /// <summary>
        ///  <br></br> Full: ReadWrite
        /// </summary>
        public int OrderStatusId
        {
            get
            {
                return _orderStatusId;
            }
            set
            {
                _orderStatusId = value;

            }
        }

        /// <summary>
        ///  <br></br> Full: ReadWrite
        /// </summary>
        public int UserId
        {
            get
            {
                return _userId;
            }
            set
            {
                _userId = value;

            }
        }

        /// <summary>
        ///  <br></br> Full: ReadWrite
        /// </summary>
        public string Notes
        {
            get
            {
                return _notes;
            }
            set
            {
                _notes = value;

            }
        }

        /// <summary>
        ///  <br></br> Full: ReadWrite
        /// </summary>
        public DateTime TimeDateStamp
        {
            get
            {
                return _timeDateStamp;
            }
            set
            {
                // Stored as given: no time zone or Kind conversion is applied.
                _timeDateStamp = value;

            }
        }
        #region storeRelatedProperties
        /// <summary>
        ///  <br></br> Full: ReadWrite
        /// </summary>
        public Guid RowGuid
        {
            get
            {
                return _rowGuid;
            }
            set
            {
                _rowGuid = value;

            }
        }

        /// <summary>
        ///  <br></br> Full: ReadWrite
        /// </summary>
        public bool? IsSynced
        {
            get
            {
                return _isSynced;
            }
            set
            {
                _isSynced = value;

            }
        }
        /// <summary>
        /// StoreId and MerchantId are NotMapped, so they exist only on the in-memory object and are
        /// not written with the row.
        /// </summary>
        [NotMapped]
        public string StoreId
        {
            get
            {
                return _storeId;
            }
            set
            {
                _storeId = value;

            }
        }

        [NotMapped]
        public string MerchantId
        {
            get
            {
                return _merchantId;
            }
            set
            {
                _merchantId = value;

            }
        }
        #endregion

        /// <summary>
        /// Declared to satisfy INotifyPropertyChanged; no member of this class raises it.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;
    }
}
