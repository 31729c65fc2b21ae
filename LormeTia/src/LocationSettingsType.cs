/*
 * Lists one location settings category with its type id, description and parent category, plus a
 * row GUID and sync flag set in the constructor.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class LocationSettingsType
    {

        public LocationSettingsType()
        {
            RowGuid = Guid.NewGuid();
            IsSynced = false;
        }

        [Key]
        public int Id { get; set; }
        public int LocationSettingsTypeId { get; set; }
        public string SettingTypeDesc { get; set; }
        public int ParentCategoryId { get; set; }

        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }

        /// <summary>
        /// Carries no NotMapped attribute, so by convention it is mapped, unlike StoreId elsewhere.
        /// </summary>
        public string StoreId { get; set; }

        
    }
}
