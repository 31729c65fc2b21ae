/*
 * Holds one recipe category as a data-bound entity, following the same pattern as the recipe
 * class. Setters ignore unchanged values; otherwise they store the new value and raise
 * PropertyChanged with the property name. A new instance gets a fresh RowGuid and IsSynced set to
 * false, while StoreId and MerchantId are marked NotMapped so they stay out of the stored columns.
 */
using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Xml.Serialization;

namespace LormeTia
{
    public class BarRecipeCategory : INotifyPropertyChanged
    {
        private int barRecipeCategoryId;
        private string barRecipeCategory1;
        private Guid rowGuid;
        private bool? isSynced;
        private string storeId;
        private string merchantId;

        /// <summary>
        /// No handler can be attached during construction, so these assignments raise no events.
        /// Unlike the recipe constructor there is no try/catch here, so any exception reaches the
        /// caller.
        /// </summary>
        public BarRecipeCategory()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int BarRecipeCategoryId {
            get { return barRecipeCategoryId; }
            set
            {
                if (barRecipeCategoryId == value)
                    return;
                barRecipeCategoryId = value;
                OnPropertyChanged(nameof(BarRecipeCategory.BarRecipeCategoryId));
            }
        }

        /// <summary>
        /// C# forbids a member with the same name as its enclosing type, so the property carries a
        /// suffix and Column maps it back to a column named BarRecipeCategory, limited to 50
        /// characters.
        /// </summary>
        [Column("BarRecipeCategory")]
        [StringLength(50)]
        public string BarRecipeCategory1 {
            get { return barRecipeCategory1; }
            set
            {
                // Ordinal comparison makes case-only edits count as changes, and null versus the
                // empty string also raises the event.
                if (string.Equals(barRecipeCategory1, value, StringComparison.Ordinal))
                    return;
                barRecipeCategory1 = value;
                OnPropertyChanged(nameof(BarRecipeCategory.BarRecipeCategory1));
            }
        }

        public Guid RowGuid {
            get { return rowGuid; }
            set
            {
                if (rowGuid == value)
                    return;
                rowGuid = value;
                OnPropertyChanged(nameof(BarRecipeCategory.RowGuid));
            }
        }

        public bool? IsSynced {
            get { return isSynced; }
            set
            {
                // Going from null to false counts as a change here, while two nulls are treated as
                // equal.
                if (Nullable.Equals(isSynced, value))
                    return;
                isSynced = value;
                OnPropertyChanged(nameof(BarRecipeCategory.IsSynced));
            }
        }

        [NotMapped]
        public string StoreId {
            get { return storeId; }
            set
            {
                if (string.Equals(storeId, value, StringComparison.Ordinal))
                    return;
                storeId = value;
                OnPropertyChanged(nameof(BarRecipeCategory.StoreId));
            }
        }

        [NotMapped]
        public string MerchantId {
            get { return merchantId; }
            set
            {
                if (string.Equals(merchantId, value, StringComparison.Ordinal))
                    return;
                merchantId = value;
                OnPropertyChanged(nameof(BarRecipeCategory.MerchantId));
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(string propertyName)
        {
            // The local copy keeps the null check and the call on the same delegate, even if the
            // last subscriber detaches in between.
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null)
                handler(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
