/*
 * Represents a button row with a key, a description and a nullable disable flag.
 * AddINotifyPropertyChangedInterface asks the PropertyChanged weaver to add change notification.
 * The constructor stamps a new RowGuid and sets IsSynced to false.
 */
using PropertyChanged;
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;


namespace LormeTia
{
    [AddINotifyPropertyChangedInterface]
    public class uiLoginButton
    {
        public uiLoginButton()
        {
            RowGuid = System.Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int ButtonId { get; set; }

        [StringLength(50)]
        public string ButtonDescription { get; set; }

        public Nullable<bool> Disable { get; set; }
        public System.Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }
        [NotMapped]
        public string StoreId { get; set; }
    }
}
