namespace LormeTia
{
    using System;
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Data.Entity;
    using System.Diagnostics;

    public class RegularMenuSpecial : INotifyPropertyChanged
    {
        [Key]
        public int SpecialPriceId
        {
            get
            {
                return _specialPriceId;
            }

            set
            {
                if (_specialPriceId != value)
                {
                    _specialPriceId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(SpecialPriceId)));
                }
            }
        }
        int _specialPriceId;

        public int? RegularItemId
        {
            get
            {
                return _regularItemId;
            }

            set
            {
                if (_regularItemId != value)
                {
                    _regularItemId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(RegularItemId)));
                }
            }
        }
        int? _regularItemId;

        /// <summary>
        /// 0: the special is for the item RegularItemId; 1: for every item of MenuCategoryId.
        /// </summary>
        public int? SpecialType
        {
            get
            {
                return _specialType;
            }

            set
            {
                if (_specialType != value)
                {
                    _specialType = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(SpecialType)));
                }
            }
        }
        int? _specialType;

        public int? MenuCategoryId
        {
            get
            {
                return _menuCategoryId;
            }

            set
            {
                if (_menuCategoryId != value)
                {
                    _menuCategoryId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(MenuCategoryId)));
                }
            }
        }
        int? _menuCategoryId;

        [Column(TypeName = "datetime2")]
        public DateTime? StartTime
        {
            get
            {
                return _startTime;
            }

            set
            {
                if (_startTime != value)
                {
                    _startTime = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(StartTime)));
                }
            }
        }
        DateTime? _startTime;

        [Column(TypeName = "datetime2")]
        public DateTime? EndTime
        {
            get
            {
                return _endTime;
            }

            set
            {
                if (_endTime != value)
                {
                    _endTime = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(EndTime)));
                }
            }
        }
        DateTime? _endTime;

        public int? DayOfWeek
        {
            get
            {
                return _dayOfWeek;
            }

            set
            {
                if (_dayOfWeek != value)
                {
                    _dayOfWeek = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(DayOfWeek)));
                }
            }
        }
        int? _dayOfWeek;

        public int PriceMethod
        {
            get
            {
                return _priceMethod;
            }

            set
            {
                if (_priceMethod != value)
                {
                    _priceMethod = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(PriceMethod)));
                }
            }
        }
        int _priceMethod;

        public double? Price
        {
            get
            {
                return _price;
            }

            set
            {
                if (!Nullable.Equals(_price, value))
                {
                    _price = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(Price)));
                }
            }
        }
        double? _price;

        public bool? ApplyDiscountOptionals
        {
            get
            {
                return _applyDiscountOptionals;
            }

            set
            {
                if (_applyDiscountOptionals != value)
                {
                    _applyDiscountOptionals = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(ApplyDiscountOptionals)));
                }
            }
        }
        bool? _applyDiscountOptionals;

        public bool? Disable
        {
            get
            {
                return _disable;
            }

            set
            {
                if (_disable != value)
                {
                    _disable = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(Disable)));
                }
            }
        }
        bool? _disable;

        [NotMapped]
        public TimeSpan TimeSpanOn
        {
            get
            {
                return _timeSpanOn;
            }

            set
            {
                if (_timeSpanOn != value)
                {
                    _timeSpanOn = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(TimeSpanOn)));
                }
            }
        }
        TimeSpan _timeSpanOn;

        [NotMapped]
        public TimeSpan TimeSpanOff
        {
            get
            {
                return _timeSpanOff;
            }

            set
            {
                if (_timeSpanOff != value)
                {
                    _timeSpanOff = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(TimeSpanOff)));
                }
            }
        }
        TimeSpan _timeSpanOff;

        [NotMapped]
        public string EditorDescription
        {
            get
            {
                return _editorDescription;
            }

            set
            {
                if (_editorDescription != value)
                {
                    _editorDescription = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(EditorDescription)));
                }
            }
        }
        string _editorDescription;

        public Guid RowGuid
        {
            get
            {
                return _rowGuid;
            }

            set
            {
                if (_rowGuid != value)
                {
                    _rowGuid = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(RowGuid)));
                }
            }
        }
        Guid _rowGuid;

        public bool? IsSynced
        {
            get
            {
                return _isSynced;
            }

            set
            {
                if (_isSynced != value)
                {
                    _isSynced = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(IsSynced)));
                }
            }
        }
        bool? _isSynced;

        public RegularMenuSpecial()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
            Disable = false;
        }

        [NotMapped]
        public string StoreId
        {
            get
            {
                return _storeId;
            }

            set
            {
                if (_storeId != value)
                {
                    _storeId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(StoreId)));
                }
            }
        }
        string _storeId;

        [NotMapped]
        public string MerchantId
        {
            get
            {
                return _merchantId;
            }

            set
            {
                if (_merchantId != value)
                {
                    _merchantId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(MerchantId)));
                }
            }
        }
        string _merchantId;

        public event PropertyChangedEventHandler PropertyChanged;

        [GeneratedCode("PropertyChanged.Fody", "4.1.0.0")]
        [DebuggerNonUserCode]
        protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
        {
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null)
            {
                handler(this, eventArgs);
            }
        }
    }
}
