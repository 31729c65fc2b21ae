using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;


namespace LormeTia;

public class PaidOutVendor: INotifyPropertyChanged
{
    public PaidOutVendor()
    {
        RowGuid = Guid.NewGuid();
        IsSynced = false;
    }

    //PaidOutVendorId
    public int PaidOutVendorId
    {
        get { return this.paidOutVendorId; }
        set
        {
            if (this.paidOutVendorId == value)
            {
                return;
            }

            this.paidOutVendorId = value;
            this.OnPropertyChanged(new PropertyChangedEventArgs(nameof(PaidOutVendorId)));
        }
    }

    private int paidOutVendorId;
    public int? ButtonPosition
    {
        get { return this.buttonPosition; }
        set
        {
            if (this.buttonPosition == value)
            {
                return;
            }

            this.buttonPosition = value;
            this.OnPropertyChanged(new PropertyChangedEventArgs(nameof(ButtonPosition)));
        }
    }

    private int? buttonPosition;

    [Column("PaidOutVendor"), StringLength(50)]
    public string PaidOutVendor1
    {
        get { return this.paidOutVendor1; }
        set
        {
            if (this.paidOutVendor1 == value)
            {
                return;
            }

            this.paidOutVendor1 = value;
            this.OnPropertyChanged(new PropertyChangedEventArgs(nameof(PaidOutVendor1)));
        }
    }

    private string paidOutVendor1;

    public Guid RowGuid
    {
        get { return this.rowGuid; }
        set
        {
            if (this.rowGuid == value)
            {
                return;
            }

            this.rowGuid = value;
            this.OnPropertyChanged(new PropertyChangedEventArgs(nameof(RowGuid)));
        }
    }

    private Guid rowGuid;
    public bool? IsSynced
    {
        get { return this.isSynced; }
        set
        {
            if (this.isSynced == value)
            {
                return;
            }

            this.isSynced = value;
            this.OnPropertyChanged(new PropertyChangedEventArgs(nameof(IsSynced)));
        }
    }

    private bool? isSynced;

    [NotMapped]
    public string StoreId
    {
        get { return this.storeId; }
        set
        {
            if (this.storeId == value)
            {
                return;
            }

            this.storeId = value;
            this.OnPropertyChanged(new PropertyChangedEventArgs(nameof(StoreId)));
        }
    }

    private string storeId;

    [NotMapped]
    public string MerchantId
    {
        get { return this.merchantId; }
        set
        {
            if (this.merchantId == value)
            {
                return;
            }

            this.merchantId = value;
            this.OnPropertyChanged(new PropertyChangedEventArgs(nameof(MerchantId)));
        }
    }

    private string merchantId;

    public event PropertyChangedEventHandler PropertyChanged;

    [GeneratedCode("PropertyChanged.Fody", "4.1.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCode]
    protected void OnPropertyChanged(PropertyChangedEventArgs eventArgs)
    {
        PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
        if (propertyChanged != null)
        {
            propertyChanged(this, eventArgs);
        }
    }
}
