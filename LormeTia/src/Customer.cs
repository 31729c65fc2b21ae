/*
 * Customer is a bindable record for one customer. The constructor seeds defaults and registers the
 * detail collection with Xamarin.Forms so it can be used across threads, guarded by a lock
 * callback. Every property setter follows one pattern: compare the new value with the backing
 * field, return early if they are equal, otherwise store it and raise PropertyChanged with the
 * property's name. DataAnnotations attributes mark the key, length limits and the display-only
 * members that an attribute-aware persistence mapper should skip. None of the text properties is
 * computed from the others; whoever loads the customer must fill them.
 */
using System;
using System.Collections;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using SettingsHelpers;
using Xamarin.Forms;

namespace LormeTia
{
    /// <summary>
    /// Setters decide equality by kind of value. Strings use a case-sensitive ordinal comparison.
    /// Nullable values, Guids and DateTimes compare by value. Arrays and object references go
    /// through static object.Equals, so a different instance with the same contents still raises a
    /// change.
    /// </summary>
    public class Customer : INotifyPropertyChanged
    {
        /// <summary>
        /// Each backing field is read and written only by its property, except that the
        /// constructor's defaults also flow through the setters.
        /// </summary>
        private string _AdditionalNotes;
        private int _CustomerId;
        private string _DeliveryChargeText;
        private string _DeliveryZoneText;
        private string _LoyaltyCardTrack;
        private string _MapAddress;
        private bool? _TaxExempt;
        private Guid _RowGuid;
        private bool? _IsSynced;
        private string _StoreId;
        private string _MerchantId;
        private string _PhoneNumber;
        private string _PhoneNumberText;
        private int? _PhoneNumberType;
        private string _StreetNumberAndAddress;
        private Guid _CustomerGuid;
        private bool? _IsBlocked;
        private string _ReasonBlocked;
        private byte[] _CustomerImage;
        private byte[] _SignatureImage;
        private string _UserDefinedField1;
        private string _UserDefinedField2;
        private string _UserDefinedField3;
        private string _LastName;
        private string _FirstName;
        private string _Email;
        private bool? _SendOffers;
        private string _FullNameText;
        private string _FullNamePhoneAddressText;
        private string _CustomerSinceText;
        private int _OrderCount;
        private string _OrderCountText;
        private string _TotalSpentText;
        private string _AverageOrderText;
        private string _LastOrderDateText;
        private string _LastOrderAmountText;
        private string _PhoneNumberFormatted;
        private LoyaltyCard _LoyaltyCardInfo;
        private CustomerAccount _CustomerAccountInfo;
        private bool _HasCustomerAccountTransactions;
        private ObservableCollection<CustomerDetail> _CustomerDetails;
        private CustomerDetail _SelectedCustomerDetail;
        private string _AlternatePhone;
        private DateTime _CustomerSince;
        private int? _CustomerTypeId;
        /// <summary>
        /// This is the only field with an initializer. It runs before the constructor body, so
        /// LoyaltyCardId starts as an empty string without raising an event, while every other
        /// string starts as null.
        /// </summary>
        private string _LoyaltyCardId = string.Empty;

        /// <summary>
        /// Defaults are assigned through the public setters, so each one that differs from the
        /// field's default raises PropertyChanged. OnPropertyChanged is virtual, so a derived class
        /// that overrides it sees these calls while the base constructor is still running.
        /// </summary>
        public Customer()
        {
            // Any exception here is logged and swallowed. The constructor still returns, with only
            // the assignments made before the failure in place.
            try
            {
                // The field starts as null, and 0 differs from null for int?, so this assignment
                // stores 0 and raises an event.
                PhoneNumberType = 0;
                // Every new instance gets a fresh Guid. Guid.Empty, the field default, never
                // equals it, so the setter always fires here.
                RowGuid = Guid.NewGuid();
                IsSynced = false;
                // The collection must exist before EnableCollectionSynchronization below, because
                // that call registers this exact instance.
                CustomerDetails = new ObservableCollection<CustomerDetail>();
                // The placeholder detail is not added to CustomerDetails, so the selected item
                // starts outside the list.
                SelectedCustomerDetail = new CustomerDetail();
                // Non-null placeholders let bindings to nested paths such as CustomerAccountInfo
                // members resolve before real data is loaded.
                CustomerAccountInfo = new CustomerAccount();
                CustomerTypeId = 0;

                LoyaltyCardInfo = new LoyaltyCard();

                // The user-defined fields start as empty strings rather than null. A later
                // assignment of null therefore counts as a change under the ordinal comparison and
                // raises an event.
                UserDefinedField1 = string.Empty;
                UserDefinedField2 = string.Empty;
                UserDefinedField3 = string.Empty;
                // The nullable flags start as false rather than null. For bool?, null and false
                // are unequal, so setting either one later still notifies.
                TaxExempt = false;
                IsSynced = false;
                SendOffers = false;
                // DateTime.Now gives local time with the time of day included, not a date-only
                // value.
                CustomerSince = DateTime.Now;

                // The context argument is null, and the callback ignores it anyway. Only the
                // instance present at this moment is registered. A collection assigned later
                // through the CustomerDetails setter is not registered here.
                BindingBase.EnableCollectionSynchronization(CustomerDetails, null,ObservableCollectionCallback);
            }
            catch (Exception ex)
            {
                ErrorLog.WriteErrorLog(ex);
            }
        }
        /// <summary>
        /// Xamarin.Forms calls this whenever it needs to read or change the registered collection.
        /// writeAccess and context are ignored, so reads and writes take the same exclusive lock.
        /// Background code that changes the collection must lock the same collection object for the
        /// two to be serialized.
        /// </summary>
        private void ObservableCollectionCallback(IEnumerable collection, object context,Action accessMethod, bool writeAccess)
        {
            try
            {
                // `lock` ensures that only one thread access the collection at a time
                lock (collection)
                {
                    // A null accessMethod is skipped, so the callback then does nothing inside the
                    // lock.
                    accessMethod?.Invoke();
                }
            }
            catch (Exception ex)
            {
                // Failures inside the access method are logged and not rethrown, so the binding
                // engine sees a normal return.
                ErrorLog.WriteErrorLog(ex);
            }
        }

        #region " Notify UI "
        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Handlers run synchronously on whichever thread calls a setter. The names are string
        /// literals, so renaming a property means updating its literal, or bindings stop hearing
        /// about it.
        /// </summary>
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(PropertyName));
        }
        #endregion

        #region  " Properties "

        /// <summary>
        /// StringLength only describes a limit for validators and mappers. The setter accepts a
        /// string of any length.
        /// </summary>
        [StringLength(255)]
        public string AdditionalNotes
        {
            get { return _AdditionalNotes; }
            set
            {
                // Ordinal comparison treats null and null as equal, but null and "" as different,
                // and "Note" and "note" as different. Each of those differences raises an event.
                if (string.Equals(_AdditionalNotes, value, StringComparison.Ordinal))
                    return;
                _AdditionalNotes = value;
                OnPropertyChanged("AdditionalNotes");
            }
        }

        
        /// <summary>
        /// This is the key for persistence. Its default of 0 is left as is by the constructor.
        /// </summary>
        [Key]
        public int CustomerId
        {
            get { return _CustomerId; }
            set
            {
                if (_CustomerId == value)
                    return;
                _CustomerId = value;
                OnPropertyChanged("CustomerId");
            }
        }


        /// <summary>
        /// This and the other NotMapped text properties hold display strings that callers set. They
        /// are not computed here.
        /// </summary>
        [NotMapped]
        public string DeliveryChargeText
        {
            get { return _DeliveryChargeText; }
            set
            {
                if (string.Equals(_DeliveryChargeText, value, StringComparison.Ordinal))
                    return;
                _DeliveryChargeText = value;
                OnPropertyChanged("DeliveryChargeText");
            }
        }

 
        [NotMapped]
        public string DeliveryZoneText
        {
            get { return _DeliveryZoneText; }
            set
            {
                if (string.Equals(_DeliveryZoneText, value, StringComparison.Ordinal))
                    return;
                _DeliveryZoneText = value;
                OnPropertyChanged("DeliveryZoneText");
            }
        }


        /// <summary>
        /// Unlike the other strings, LoyaltyCardId is empty, not null, on a new instance because of
        /// its field initializer.
        /// </summary>
        public string LoyaltyCardId
        {
            get { return _LoyaltyCardId; }
            set
            {
                if (string.Equals(_LoyaltyCardId, value, StringComparison.Ordinal))
                    return;
                _LoyaltyCardId = value;
                OnPropertyChanged("LoyaltyCardId");
            }
        }
      
        public string LoyaltyCardTrack
        {
            get { return _LoyaltyCardTrack; }
            set
            {
                if (string.Equals(_LoyaltyCardTrack, value, StringComparison.Ordinal))
                    return;
                _LoyaltyCardTrack = value;
                OnPropertyChanged("LoyaltyCardTrack");
            }
        }

      
        [NotMapped]
        public string MapAddress
        {
            get { return _MapAddress; }
            set
            {
                if (string.Equals(_MapAddress, value, StringComparison.Ordinal))
                    return;
                _MapAddress = value;
                OnPropertyChanged("MapAddress");
            }
        }


      
        public bool? TaxExempt
        {
            get { return _TaxExempt; }
            set
            {
                // For bool?, null equals null, but null and false differ. Moving from null to
                // false therefore raises an event.
                if (_TaxExempt == value)
                    return;
                _TaxExempt = value;
                OnPropertyChanged("TaxExempt");
            }
        }


      
        public Guid RowGuid
        {
            get { return _RowGuid; }
            set
            {
                // Guid equality compares all 16 bytes, so only a different identifier raises a
                // change.
                if (_RowGuid == value)
                    return;
                _RowGuid = value;
                OnPropertyChanged("RowGuid");
            }
        }


      
        public bool? IsSynced
        {
            get { return _IsSynced; }
            set
            {
                if (_IsSynced == value)
                    return;
                _IsSynced = value;
                OnPropertyChanged("IsSynced");
            }
        }


        [NotMapped]
        public string StoreId
        {
            get { return _StoreId; }
            set
            {
                if (string.Equals(_StoreId, value, StringComparison.Ordinal))
                    return;
                _StoreId = value;
                OnPropertyChanged("StoreId");
            }
        }


        [NotMapped]
        public string MerchantId
        {
            get { return _MerchantId; }
            set
            {
                if (string.Equals(_MerchantId, value, StringComparison.Ordinal))
                    return;
                _MerchantId = value;
                OnPropertyChanged("MerchantId");
            }
        }


        /// <summary>
        /// The limit of 50 is metadata only. PhoneNumberText and PhoneNumberFormatted are separate
        /// properties and are not updated when this one changes.
        /// </summary>
        [StringLength(50)]
        public string PhoneNumber
        {
            get { return _PhoneNumber; }
            set
            {
                if (string.Equals(_PhoneNumber, value, StringComparison.Ordinal))
                    return;
                _PhoneNumber = value;
                OnPropertyChanged("PhoneNumber");
            }
        }

   
        [NotMapped]
        public string PhoneNumberText
        {
            get { return _PhoneNumberText; }
            set
            {
                if (string.Equals(_PhoneNumberText, value, StringComparison.Ordinal))
                    return;
                _PhoneNumberText = value;
                OnPropertyChanged("PhoneNumberText");
            }
        }

      
        /// <summary>
        /// The constructor sets this to 0. Null remains a possible value, distinct from 0 for
        /// change detection.
        /// </summary>
        public int? PhoneNumberType
        {
            get { return _PhoneNumberType; }
            set
            {
                if (_PhoneNumberType == value)
                    return;
                _PhoneNumberType = value;
                OnPropertyChanged("PhoneNumberType");
            }
        }

      
        [NotMapped]
        public string StreetNumberAndAddress
        {
            get { return _StreetNumberAndAddress; }
            set
            {
                if (string.Equals(_StreetNumberAndAddress, value, StringComparison.Ordinal))
                    return;
                _StreetNumberAndAddress = value;
                OnPropertyChanged("StreetNumberAndAddress");
            }
        }

       
        /// <summary>
        /// CustomerGuid is separate from RowGuid. The constructor does not set it, so it stays
        /// Guid.Empty until assigned.
        /// </summary>
        [NotMapped]
        public Guid CustomerGuid
        {
            get { return _CustomerGuid; }
            set
            {
                if (_CustomerGuid == value)
                    return;
                _CustomerGuid = value;
                OnPropertyChanged("CustomerGuid");
            }
        }

       
        public bool? IsBlocked
        {
            get { return _IsBlocked; }
            set
            {
                if (_IsBlocked == value)
                    return;
                _IsBlocked = value;
                OnPropertyChanged("IsBlocked");
            }
        }

       
        public string ReasonBlocked
        {
            get { return _ReasonBlocked; }
            set
            {
                if (string.Equals(_ReasonBlocked, value, StringComparison.Ordinal))
                    return;
                _ReasonBlocked = value;
                OnPropertyChanged("ReasonBlocked");
            }
        }

       
        public byte[] CustomerImage
        {
            get { return _CustomerImage; }
            set
            {
                // object.Equals on arrays compares references. A new array with identical bytes
                // raises an event, while changing bytes in the current array raises nothing.
                if (Equals(_CustomerImage, value))
                    return;
                _CustomerImage = value;
                OnPropertyChanged("CustomerImage");
            }
        }

       
        public byte[] SignatureImage
        {
            get { return _SignatureImage; }
            set
            {
                // Same reference rule as CustomerImage: only assigning a different array instance
                // notifies.
                if (Equals(_SignatureImage, value))
                    return;
                _SignatureImage = value;
                OnPropertyChanged("SignatureImage");
            }
        }

      
        public string UserDefinedField1
        {
            get { return _UserDefinedField1; }
            set {
                if (string.Equals(_UserDefinedField1, value, StringComparison.Ordinal))
                    return;
                _UserDefinedField1 = value;
                OnPropertyChanged("UserDefinedField1");
            }
        }

        
        public string UserDefinedField2
        {
            get { return _UserDefinedField2; }
            set
            {
                if (string.Equals(_UserDefinedField2, value, StringComparison.Ordinal))
                    return;
                _UserDefinedField2 = value;
                OnPropertyChanged("UserDefinedField2");
            }
        }

       
        public string UserDefinedField3
        {
            get { return _UserDefinedField3; }
            set
            {
                if (string.Equals(_UserDefinedField3, value, StringComparison.Ordinal))
                    return;
                _UserDefinedField3 = value;
                OnPropertyChanged("UserDefinedField3");
            }
        }

        public string LastName
        {
            get { return _LastName; }
            set
            {
                if (string.Equals(_LastName, value, StringComparison.Ordinal))
                    return;
                _LastName = value;
                OnPropertyChanged("LastName");
            }
        }

        public string FirstName
        {
            get { return _FirstName; }
            set
            {
                if (string.Equals(_FirstName, value, StringComparison.Ordinal))
                    return;
                _FirstName = value;
                OnPropertyChanged("FirstName");
            }
        }

        public string Email
        {
            get { return _Email; }
            set
            {
                if (string.Equals(_Email, value, StringComparison.Ordinal))
                    return;
                _Email = value;
                OnPropertyChanged("Email");
            }
        }



        public bool? SendOffers
        {
            get { return _SendOffers; }
            set
            {
                if (_SendOffers == value)
                    return;
                _SendOffers = value;
                OnPropertyChanged("SendOffers");
            }
        }



        /// <summary>
        /// FullNameText is not derived from FirstName or LastName. Changing the names leaves it as
        /// it was.
        /// </summary>
        [NotMapped]
        public string FullNameText
        {
            get { return _FullNameText; }
            set
            {
                if (string.Equals(_FullNameText, value, StringComparison.Ordinal))
                    return;
                _FullNameText = value;
                OnPropertyChanged("FullNameText");
            }
        }


        [NotMapped]
        public string FullNamePhoneAddressText
        {
            get { return _FullNamePhoneAddressText; }
            set
            {
                if (string.Equals(_FullNamePhoneAddressText, value, StringComparison.Ordinal))
                    return;
                _FullNamePhoneAddressText = value;
                OnPropertyChanged("FullNamePhoneAddressText");
            }
        }


        [NotMapped]
        public string CustomerSinceText
        {
            get { return _CustomerSinceText; }
            set
            {
                if (string.Equals(_CustomerSinceText, value, StringComparison.Ordinal))
                    return;
                _CustomerSinceText = value;
                OnPropertyChanged("CustomerSinceText");
            }
        }


        /// <summary>
        /// OrderCount and OrderCountText are independent. Setting the number does not refresh the
        /// text.
        /// </summary>
        [NotMapped]
        public int OrderCount
        {
            get { return _OrderCount; }
            set
            {
                if (_OrderCount == value)
                    return;
                _OrderCount = value;
                OnPropertyChanged("OrderCount");
            }
        }


        [NotMapped]
        public string OrderCountText
        {
            get { return _OrderCountText; }
            set
            {
                if (string.Equals(_OrderCountText, value, StringComparison.Ordinal))
                    return;
                _OrderCountText = value;
                OnPropertyChanged("OrderCountText");
            }
        }


        [NotMapped]
        public string TotalSpentText
        {
            get { return _TotalSpentText; }
            set
            {
                if (string.Equals(_TotalSpentText, value, StringComparison.Ordinal))
                    return;
                _TotalSpentText = value;
                OnPropertyChanged("TotalSpentText");
            }
        }


        [NotMapped]
        public string AverageOrderText
        {
            get { return _AverageOrderText; }
            set
            {
                if (string.Equals(_AverageOrderText, value, StringComparison.Ordinal))
                    return;
                _AverageOrderText = value;
                OnPropertyChanged("AverageOrderText");
            }
        }


        [NotMapped]
        public string LastOrderDateText
        {
            get { return _LastOrderDateText; }
            set
            {
                if (string.Equals(_LastOrderDateText, value, StringComparison.Ordinal))
                    return;
                _LastOrderDateText = value;
                OnPropertyChanged("LastOrderDateText");
            }
        }


        [NotMapped]
        public string LastOrderAmountText
        {
            get { return _LastOrderAmountText; }
            set
            {
                if (string.Equals(_LastOrderAmountText, value, StringComparison.Ordinal))
                    return;
                _LastOrderAmountText = value;
                OnPropertyChanged("LastOrderAmountText");
            }
        }


        [NotMapped]
        public string PhoneNumberFormatted
        {
            get { return _PhoneNumberFormatted; }
            set
            {
                if (string.Equals(_PhoneNumberFormatted, value, StringComparison.Ordinal))
                    return;
                _PhoneNumberFormatted = value;
                OnPropertyChanged("PhoneNumberFormatted");
            }
        }


        [NotMapped]
        public LoyaltyCard LoyaltyCardInfo
        {
            get { return _LoyaltyCardInfo; }
            set
            {
                // static Equals returns true for the same reference or when both are null.
                // Otherwise it defers to LoyaltyCard's own Equals, which decides whether a
                // replacement counts as a change.
                if (Equals(_LoyaltyCardInfo, value))
                    return;
                _LoyaltyCardInfo = value;
                OnPropertyChanged("LoyaltyCardInfo");
            }
        }


        [NotMapped]
        public CustomerAccount CustomerAccountInfo
        {
            get { return _CustomerAccountInfo; }
            set
            {
                if (Equals(_CustomerAccountInfo, value))
                    return;
                _CustomerAccountInfo = value;
                OnPropertyChanged("CustomerAccountInfo");
            }
        }


        [NotMapped]
        public bool HasCustomerAccountTransactions
        {
            get { return _HasCustomerAccountTransactions; }
            set
            {
                if (_HasCustomerAccountTransactions == value)
                    return;
                _HasCustomerAccountTransactions = value;
                OnPropertyChanged("HasCustomerAccountTransactions");
            }
        }


        /// <summary>
        /// Replacing the collection raises a change for bindings, but the new instance is not
        /// passed to EnableCollectionSynchronization, so the lock callback does not cover it.
        /// </summary>
        [NotMapped]
        public ObservableCollection<CustomerDetail> CustomerDetails
        {
            get { return _CustomerDetails; }
            set
            {
                if (Equals(_CustomerDetails, value))
                    return;
                _CustomerDetails = value;
                OnPropertyChanged("CustomerDetails");
            }
        }


        /// <summary>
        /// The constructor's placeholder is a standalone object. Setting the property to an item
        /// from CustomerDetails replaces it by reference.
        /// </summary>
        [NotMapped]
        public CustomerDetail SelectedCustomerDetail
        {
            get { return _SelectedCustomerDetail; }
            set
            {
                if (Equals(_SelectedCustomerDetail, value))
                    return;
                _SelectedCustomerDetail = value;
                OnPropertyChanged("SelectedCustomerDetail");
            }
        }

        public string AlternatePhone
        {
            get { return _AlternatePhone; }
            set
            {
                if (string.Equals(_AlternatePhone, value, StringComparison.Ordinal))
                    return;
                _AlternatePhone = value;
                OnPropertyChanged("AlternatePhone");
            }
        }
        public DateTime CustomerSince
        {
            get { return _CustomerSince; }
            set
            {
                // DateTime.Equals compares ticks only and ignores Kind, so a local and a UTC value
                // with the same ticks count as equal and raise no event.
                if (DateTime.Equals(_CustomerSince, value))
                    return;
                _CustomerSince = value;
                OnPropertyChanged("CustomerSince");
            }
        }

        /// <summary>
        /// The constructor sets this to 0, so a new customer starts with 0 rather than null.
        /// </summary>
        public int? CustomerTypeId
        {
            get { return _CustomerTypeId; }
            set
            {
                if (_CustomerTypeId == value)
                    return;
                _CustomerTypeId = value;
                OnPropertyChanged("CustomerTypeId");
            }
        }
        #endregion
    }
}
