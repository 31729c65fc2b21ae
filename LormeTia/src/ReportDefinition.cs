namespace LormeTia
{
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Data.Entity;
    using System.Diagnostics;

    public class ReportDefinition : INotifyPropertyChanged
    {
        public int ReportDefinitionID
        {
            get
            {
                return _reportDefinitionID;
            }

            set
            {
                if (_reportDefinitionID != value)
                {
                    _reportDefinitionID = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(ReportDefinitionID)));
                }
            }
        }
        int _reportDefinitionID;

        [StringLength(50)]
        public string ButtonText
        {
            get
            {
                return _buttonText;
            }

            set
            {
                if (_buttonText != value)
                {
                    _buttonText = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(ButtonText)));
                }
            }
        }
        string _buttonText;

        public bool? IsEnabled
        {
            get
            {
                return _isEnabled;
            }

            set
            {
                if (_isEnabled != value)
                {
                    _isEnabled = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(IsEnabled)));
                }
            }
        }
        bool? _isEnabled;

        public int? ImageId
        {
            get
            {
                return _imageId;
            }

            set
            {
                if (_imageId != value)
                {
                    _imageId = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(ImageId)));
                }
            }
        }
        int? _imageId;

        [Column("ReportDefinition")]
        public string ReportDefinition1
        {
            get
            {
                return _reportDefinition1;
            }

            set
            {
                if (_reportDefinition1 != value)
                {
                    _reportDefinition1 = value;
                    OnPropertyChanged(new PropertyChangedEventArgs(nameof(ReportDefinition1)));
                }
            }
        }
        string _reportDefinition1;

        public System.Guid RowGuid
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
        System.Guid _rowGuid;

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

        public ReportDefinition()
        {
            RowGuid = System.Guid.NewGuid();
            IsSynced = false;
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
