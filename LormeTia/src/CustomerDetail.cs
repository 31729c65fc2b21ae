/*
 * Holds one customer address record as a bindable entity. Each property with a backing field
 * compares the new value with the stored one, stores it, and raises PropertyChanged only when it
 * differs. The Distance and Duration setters also rebuild a combined display text and a background
 * colour name through SetDistanceDurationText before announcing their own change. Data-annotation
 * attributes mark the key, cap some string lengths and keep display-only members out of storage.
 * The constructor gives each new instance a fresh RowGuid and marks it unsynced.
 */
using SettingsHelpers;
using PropertyChanged;
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;


namespace LormeTia
{
    /// <summary>
    /// Any property added here must follow the same compare, store, then OnPropertyChanged pattern,
    /// or bound views will not see its changes.
    /// </summary>
    public class CustomerDetail :INotifyPropertyChanged
    {
        private int _CustomerDetailsId;
        /// <summary>
        /// Key marks this member as the record's primary key for an annotation-aware mapper.
        /// </summary>
        [Key]
        public int CustomerDetailsId
        {
            get
            {
                return _CustomerDetailsId;
            }
            set
            {
                // Assigning the value already held returns here, so no event is raised for no-op
                // assignments; every backed setter in the class has this guard.
                if (_CustomerDetailsId == value) return;

                _CustomerDetailsId = value;
                OnPropertyChanged(nameof(CustomerDetailsId));
            }
        }
        private int _CustomerId;
        public int CustomerId
        {
            get
            {
                return _CustomerId;
            }
            set
            {
                if (_CustomerId == value) return;

                _CustomerId = value;
                OnPropertyChanged(nameof(CustomerId));
            }
        }
        private int _DeliveryZoneId;
        public int DeliveryZoneId
        {
            get
            {
                return _DeliveryZoneId;
            }
            set
            {
                if (_DeliveryZoneId == value) return;

                _DeliveryZoneId = value;
                OnPropertyChanged(nameof(DeliveryZoneId));
            }
        }
        /// <summary>
        /// String backing fields start as empty strings, so these properties read as empty rather
        /// than null on a new instance. Distance, Duration, Geocode and the two display texts have
        /// no initializer and start null.
        /// </summary>
        private string _LocationName = string.Empty;
        public string LocationName
        {
            get
            {
                return _LocationName;
            }
            set
            {
                // The static string.Equals handles null and compares ordinally, so assigning null
                // over an empty string counts as a change and raises the event.
                if (string.Equals(_LocationName, value)) return;

                _LocationName = value;
                OnPropertyChanged(nameof(LocationName));
            }
        }
        private string _StreetNumber = string.Empty;
        public string StreetNumber
        {
            get
            {
                return _StreetNumber;
            }
            set
            {
                if (string.Equals(_StreetNumber, value)) return;

                _StreetNumber = value;
                OnPropertyChanged(nameof(StreetNumber));
            }
        }
        private string _Street = string.Empty;
        public string Street
        {
            get
            {
                return _Street;
            }
            set
            {
                if (string.Equals(_Street, value)) return;

                _Street = value;
                OnPropertyChanged(nameof(Street));
            }
        }
        private string _Street2 = string.Empty;
        public string Street2
        {
            get
            {
                return _Street2;
            }
            set
            {
                if (string.Equals(_Street2, value)) return;

                _Street2 = value;
                OnPropertyChanged(nameof(Street2));
            }
        }
        private string _Street3 = string.Empty;
        public string Street3
        {
            get
            {
                return _Street3;
            }
            set
            {
                if (string.Equals(_Street3, value)) return;

                _Street3 = value;
                OnPropertyChanged(nameof(Street3));
            }
        }
        private string _City = string.Empty;
        public string City
        {
            get
            {
                return _City;
            }
            set
            {
                if (string.Equals(_City, value)) return;

                _City = value;
                OnPropertyChanged(nameof(City));
            }
        }
        private string _Region = string.Empty;
        public string Region
        {
            get
            {
                return _Region;
            }
            set
            {
                if (string.Equals(_Region, value)) return;

                _Region = value;
                OnPropertyChanged(nameof(Region));
            }
        }
        private string _PostalCode = string.Empty;
        public string PostalCode
        {
            get
            {
                return _PostalCode;
            }
            set
            {
                if (string.Equals(_PostalCode, value)) return;
                
                _PostalCode = value;
                OnPropertyChanged(nameof(PostalCode));
            }
        }
        private string _Notes = string.Empty;
        public string Notes
        {
            get
            {
                return _Notes;
            }
            set
            {
                if (string.Equals(_Notes, value)) return;

                _Notes = value;
                OnPropertyChanged(nameof(Notes));
            }
        }
        private string _StoreId = string.Empty;
        public string StoreId
        {
            get
            {
                return _StoreId;
            }
            set
            {
                if (string.Equals(_StoreId, value)) return;

                _StoreId = value;
                OnPropertyChanged(nameof(StoreId));
            }
        }
        private string _MerchantId = string.Empty;
        public string MerchantId
        {
            get
            {
                return _MerchantId;
            }
            set
            {
                if (string.Equals(_MerchantId, value)) return;

                _MerchantId = value;
                OnPropertyChanged(nameof(MerchantId));
            }
        }
        private bool _IsSynced;
        public bool IsSynced
        {
            get
            {
                return _IsSynced;
            }
            set
            {
                if (_IsSynced == value) return;

                _IsSynced = value;
                OnPropertyChanged(nameof(IsSynced));
            }
        }
        private Guid _RowGuid;
        public Guid RowGuid
        {
            get
            {
                return _RowGuid;
            }
            set
            {
                if (_RowGuid == value) return;

                _RowGuid = value;
                OnPropertyChanged(nameof(RowGuid));
            }
        }

        private string _distance;
        /// <summary>
        /// StringLength(20) is metadata for an annotation-aware validator or mapper; the setter
        /// itself accepts any length.
        /// </summary>
        [StringLength(20)]
        public string Distance
        {
            get
            {
                return _distance;
            }
            set
            {
                if (string.Equals(_distance, value)) return;

                // The field is stored before SetDistanceDurationText runs because that method
                // reads the property. As a result, the display text and background events fire
                // before Distance's own event.
                _distance = value;
                SetDistanceDurationText();
                OnPropertyChanged(nameof(Distance));
            }

        }
        private string _duration;
        [StringLength(25)]
        public string Duration
        {
            get
            {
                return _duration;
            }
            set
            {
                if (string.Equals(_duration, value)) return;

                // Same order as Distance: store the value, rebuild the combined text, then
                // announce the change.
                _duration = value;
                SetDistanceDurationText();
                OnPropertyChanged(nameof(Duration));
            }
        }
        private string _DistanceDurationText;
        /// <summary>
        /// NotMapped keeps this computed text out of storage, so after loading it is filled only
        /// when Distance or Duration is set.
        /// </summary>
        [NotMapped]
        public string DistanceDurationText
        {
            get
            {
                return _DistanceDurationText;
            }
            set
            {
                if (string.Equals(_DistanceDurationText, value)) return;

                _DistanceDurationText = value;
                OnPropertyChanged(nameof(DistanceDurationText));
            }
        }

        private string _DistanceDurationTextBG;
        /// <summary>
        /// Holds a colour name as a string, "Transparent" or "DimGray", for a view to bind as a
        /// background.
        /// </summary>
        [NotMapped]
        public string DistanceDurationTextBG
        {
            get
            {
                return _DistanceDurationTextBG;
            }
            set
            {
                if (string.Equals(_DistanceDurationTextBG, value)) return;

                _DistanceDurationTextBG = value;
                OnPropertyChanged(nameof(DistanceDurationTextBG));
            }
        }

        /// <summary>
        /// The title (Mr, Mrs, Dr ...) chosen on the customer fields; no column keeps it.
        /// </summary>
        [NotMapped]
        public string PeopleTitle { get; set; }

        private string _Geocode;
        /// <summary>
        /// StringLength(35) limits the stored geocode text for annotation-aware validation or
        /// mapping.
        /// </summary>
        [StringLength(35)]
        public string Geocode
        {
            get
            {
                return _Geocode;
            }
            set
            {
                if (string.Equals(_Geocode, value)) return;

                _Geocode = value;
                OnPropertyChanged(nameof(Geocode));
            }
        }
        /// <summary>
        /// Assigns through the setters before any handler can be attached, so no listener sees
        /// these events. A fresh RowGuid is drawn for every instance, and a loader that later sets
        /// RowGuid replaces it. IsSynced and DeliveryZoneId already hold false and 0, so those
        /// setters return at their guards.
        /// </summary>
        public CustomerDetail()
        {
            try
            {
                DistanceDurationTextBG = "Transparent";
                RowGuid = Guid.NewGuid();
                IsSynced = false;
                DeliveryZoneId = 0;
            }
            catch (Exception ex)
            {
                // Logs through ErrorLog.WriteErrorLog and lets construction finish instead of
                // throwing.
                ErrorLog.WriteErrorLog(ex);
            }
        }
        /// <summary>
        /// Rebuilds the combined text and its background from Distance and Duration and is called
        /// from both setters. Example: Distance "3.2 km" with Duration "10 mins" gives "3.2 km / 10
        /// mins". With Duration "" the text is just "3.2 km".
        /// </summary>
        private void SetDistanceDurationText()
        {
            try
            {
                // While Duration is null, nothing is rebuilt and both outputs keep their last
                // values. On a new instance, setting Distance alone therefore leaves the text null
                // until Duration is set.
                if (Duration == null) return;
                DistanceDurationText = Distance;
                if (Duration.Length > 0)
                {
                    DistanceDurationText += " / " + Duration;
                }
                string distance = string.Empty;
                // Mid is 1-based, hence i runs from 1 to Length. Only digits, dots and commas are
                // kept, so "3.2 km" filters to "3.2" and "n/a" to an empty string.
                for (int i = 1, loopTo = Distance.Length; i <= loopTo; i++)
                {
                    if (Microsoft.VisualBasic.Information.IsNumeric(Microsoft.VisualBasic.Strings.Mid(Distance, i, 1)) | Microsoft.VisualBasic.Strings.Mid(Distance, i, 1) == "." | Microsoft.VisualBasic.Strings.Mid(Distance, i, 1) == ",")
                        distance += Microsoft.VisualBasic.Strings.Mid(Distance, i, 1);
                }
                // A filtered value that IsNumeric rejects, such as the empty string, gives a
                // Transparent background; a numeric value that converts to a long leads to
                // DimGray.
                if (!Microsoft.VisualBasic.Information.IsNumeric(distance))
                {
                    DistanceDurationTextBG = "Transparent";
                }
                else if (Microsoft.VisualBasic.CompilerServices.Conversions.ToLong(distance) > 5L)
                {
                    DistanceDurationTextBG = "DimGray";
                }
                else
                {
                    DistanceDurationTextBG = "DimGray";
                }
            }
            catch (Exception ex)
            {
                // Any exception, including one from a null Distance reaching Distance.Length, is
                // logged and not rethrown, so the calling setter still raises its own change
                // event.
                ErrorLog.WriteErrorLog(ex);
            }
        }

        #region Property Changed
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Protected and virtual so a subclass can hook every notification; the null-conditional
        /// call does nothing when no handler is attached.
        /// </summary>
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(PropertyName));
        }
        #endregion
    }
}
