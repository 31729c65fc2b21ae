/*
 * Holds one note attached to a ticket id, with a printer id and a timestamp, alongside a row GUID,
 * a sync flag, store and merchant ids and a received flag. Every setter assigns its field
 * directly, without comparison or PropertyChanged. The constructor gives each instance a new
 * RowGuid and marks it unsynced; Note stays null and the numeric ids stay 0 until set.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class OrderNote : INotifyPropertyChanged
    {
        private int _id;
        private int _ticketId;
        private string _note;
        private int _printerId;
        private DateTime _dateTimeStamp;
        private Guid _rowGuid;
        private bool? _isSynced;
        private string _storeId;
        private string _merchantId;
        /// <summary>
        /// Backs a NotMapped property, so it lives only in memory and reads false on any instance
        /// until a caller sets it.
        /// </summary>
        private bool _isReceived;

        public OrderNote()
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
        public string Note
        {
            get
            {
                return _note;
            }
            set
            {
                _note = value;

            }
        }

        /// <summary>
        ///  <br></br> Full: ReadWrite
        /// </summary>
        public int PrinterId
        {
            // Plain int with no lookup or range check; 0 on a new instance.
            get
            {
                return _printerId;
            }
            set
            {
                _printerId = value;

            }
        }

        /// <summary>
        ///  <br></br> Full: ReadWrite
        /// </summary>
        public DateTime DateTimeStamp
        {
            get
            {
                return _dateTimeStamp;
            }
            set
            {
                // Stored as given; no Kind or time zone conversion occurs here.
                _dateTimeStamp = value;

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
        /// NotMapped like MerchantId and IsReceived, so its value lives only on the object and is
        /// not stored with the note.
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

        [NotMapped]
        public bool IsReceived
        {
            get
            {
                return _isReceived;
            }
            set
            {
                _isReceived = value;

            }
        }

        /// <summary>
        /// Required by INotifyPropertyChanged but never raised by this class, so bindings on these
        /// properties do not refresh on their own.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;
    }
}
