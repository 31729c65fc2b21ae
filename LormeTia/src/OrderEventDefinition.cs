/*
 * Describes one order status as a row with an id, the status id it refers to, a description and a
 * colour string, plus a row GUID, a sync flag and a store id. Setters assign directly without
 * comparison or change notification. The constructor sets a new RowGuid and IsSynced false,
 * leaving the text fields null.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;

namespace LormeTia
{
    public class OrderEventDefinition : INotifyPropertyChanged
    {

        private int _id;
        private int _orderStatusId;
        private string _description;
        private string _color;
        private Guid _rowGuid;
        private bool? _isSynced;
        private string _storeId;

        public OrderEventDefinition()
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
            // Key property; the setter does no check for zero or duplicate values.
            set
            {
                _id = value;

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
        public string Description
        {
            get
            {
                return _description;
            }
            set
            {
                _description = value;

            }
        }

        /// <summary>
        ///  <br></br> Full: ReadWrite
        /// </summary>
        public string Color
        {
            // Any string is stored; nothing here checks that it names or encodes a colour.
            get
            {
                return _color;
            }
            set
            {
                _color = value;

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
        /// Unlike in OrderEvent and OrderNote, StoreId here has no NotMapped attribute, so it is
        /// mapped with the row.
        /// </summary>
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

        #endregion

        /// <summary>
        /// Part of the INotifyPropertyChanged contract; no setter in this class invokes it, so
        /// subscribers receive no events.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;
    }
}
