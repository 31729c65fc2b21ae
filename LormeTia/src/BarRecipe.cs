/*
 * Holds one bar recipe as a data-bound entity. Each property setter stores a new value only when
 * it differs from the current one, then raises PropertyChanged with that property's name, so bound
 * views refresh without redundant notifications. Data-annotation attributes mark BarRecipeId as
 * the key, limit the name to 50 characters, and keep StoreId, MerchantId and DrinkGlass out of the
 * mapped columns. A new instance starts with a fresh RowGuid, IsSynced set to false and a default
 * DrinkGlass.
 */
using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Xml.Serialization;
using static SettingsHelpers.ErrorLog;

namespace LormeTia
{
    public class BarRecipe : INotifyPropertyChanged
    {
        private int barRecipeId;
        private string barRecipeName;
        private string barRecipeIngredients;
        private string barRecipeDesc;
        private int? imageId;
        private int? barRecipeCategoryId;
        private Guid rowGuid;
        private bool? isSynced;
        private string storeId;
        private string merchantId;
        private DrinkGlassInfo drinkGlass;

        public BarRecipe()
        {
            // These assignments go through the property setters, but no handler can be attached
            // yet, so no PropertyChanged event fires here. Any exception is handed to
            // WriteErrorLog and is not rethrown, which can leave the object only partly set up.
            try
            {
                DrinkGlass = new DrinkGlassInfo() { ID = 1, Name = "", PathData = "" };
                // Each instance gets its own GUID, so two recipes created in memory already differ
                // on RowGuid before either has a database key.
                RowGuid = Guid.NewGuid();
                // The isSynced field starts as null, so setting false passes the equality check
                // and is stored, marking a new recipe as not yet synced.
                IsSynced = false;
            }
            catch (Exception ex)
            {
                WriteErrorLog(ex);
            }
        }

        [Key]
        public int BarRecipeId {
            get { return barRecipeId; }
            set
            {
                if (barRecipeId == value)
                    return;
                barRecipeId = value;
                OnPropertyChanged(nameof(BarRecipe.BarRecipeId));
            }
        }

        [StringLength(50)]
        public string BarRecipeName {
            get { return barRecipeName; }
            set
            {
                // Ordinal comparison treats a change in letter case as a real change, so "Mojito"
                // to "mojito" raises the event. Null and the empty string also count as different
                // values.
                if (string.Equals(barRecipeName, value, StringComparison.Ordinal))
                    return;
                barRecipeName = value;
                OnPropertyChanged(nameof(BarRecipe.BarRecipeName));
            }
        }

        public string BarRecipeIngredients {
            get { return barRecipeIngredients; }
            set
            {
                if (string.Equals(barRecipeIngredients, value, StringComparison.Ordinal))
                    return;
                barRecipeIngredients = value;
                OnPropertyChanged(nameof(BarRecipe.BarRecipeIngredients));
            }
        }

        public string BarRecipeDesc {
            get { return barRecipeDesc; }
            set
            {
                if (string.Equals(barRecipeDesc, value, StringComparison.Ordinal))
                    return;
                barRecipeDesc = value;
                OnPropertyChanged(nameof(BarRecipe.BarRecipeDesc));
            }
        }

        public int? ImageId {
            get { return imageId; }
            set
            {
                // Nullable.Equals treats two nulls as equal but null and 0 as different, so
                // clearing an id from 0 to null still notifies.
                if (Nullable.Equals(imageId, value))
                    return;
                imageId = value;
                OnPropertyChanged(nameof(BarRecipe.ImageId));
            }
        }

        public int? BarRecipeCategoryId {
            get { return barRecipeCategoryId; }
            set
            {
                if (Nullable.Equals(barRecipeCategoryId, value))
                    return;
                barRecipeCategoryId = value;
                OnPropertyChanged(nameof(BarRecipe.BarRecipeCategoryId));
            }
        }

        public Guid RowGuid {
            get { return rowGuid; }
            set
            {
                if (rowGuid == value)
                    return;
                rowGuid = value;
                OnPropertyChanged(nameof(BarRecipe.RowGuid));
            }
        }

        public bool? IsSynced {
            get { return isSynced; }
            set
            {
                if (Nullable.Equals(isSynced, value))
                    return;
                isSynced = value;
                OnPropertyChanged(nameof(BarRecipe.IsSynced));
            }
        }

        /// <summary>
        /// NotMapped keeps this value out of the persisted columns, so it lives only on the
        /// in-memory object.
        /// </summary>
        [NotMapped]
        public string StoreId {
            get { return storeId; }
            set
            {
                if (string.Equals(storeId, value, StringComparison.Ordinal))
                    return;
                storeId = value;
                OnPropertyChanged(nameof(BarRecipe.StoreId));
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
                OnPropertyChanged(nameof(BarRecipe.MerchantId));
            }
        }

        [NotMapped]
        public DrinkGlassInfo DrinkGlass {
            get { return drinkGlass; }
            set
            {
                // object.Equals returns true when both are null and false when only one is;
                // otherwise it defers to whatever Equals DrinkGlassInfo defines.
                if (object.Equals(drinkGlass, value))
                    return;
                drinkGlass = value;
                OnPropertyChanged(nameof(BarRecipe.DrinkGlass));
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void OnPropertyChanged(string propertyName)
        {
            // Copying the delegate to a local first means a subscriber removing itself between the
            // null check and the call cannot cause a null invocation.
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null)
                handler(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
