/*
 * Describes a store as an entity: its name, address, phone, opening and closing times with an
 * hours text, seven per-day flags and an enforce-hours switch, plus location and selection state
 * that is not stored.
 */
using System; 
using PropertyChanged; 
using SettingsHelpers; 
using System.ComponentModel.DataAnnotations; 
using System.ComponentModel.DataAnnotations.Schema; 
using System.ComponentModel; 
namespace LormeTia
{ 
    public class StoreInfo : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Key marks Id as the primary key, and StoreId below is a separate string identifier.
        /// </summary>
        [Key]
        public Int32 Id { get; set; } // Id (Primary key)
        public String StoreId { get; set; } // StoreId 
        public String StoreName { get; set; } // StoreName 
        public String Address { get; set; } // Address 
        public String Phone { get; set; } // Phone 
        public DateTime OpenTime { get; set; } // OpenTime 
        public DateTime CloseTime { get; set; } // CloseTime 
        public String OpenHoursDesc { get; set; } // OpenHoursDesc 
        public Boolean EnforceHours { get; set; } // EnforceHours 
        /// <summary>
        /// Day1 to Day7 are seven independent flags, and this class does not require any of them to
        /// be set.
        /// </summary>
        public Boolean Day1 { get; set; } // Day1 
        public Boolean Day2 { get; set; } // Day2 
        public Boolean Day3 { get; set; } // Day3 
        public Boolean Day4 { get; set; } // Day4 
        public Boolean Day5 { get; set; } // Day5 
        public Boolean Day6 { get; set; } // Day6 
        public Boolean Day7 { get; set; } // Day7 
        /// <summary>
        /// NotMapped keeps this property and the four after it out of the database mapping, so
        /// their values exist only on the in-memory object.
        /// </summary>
        [NotMapped()]
        public Double? Latitude { get; set; }
        [NotMapped()]
        public Double? Longitude { get; set; }
        [NotMapped()]
        public String Geocode { get; set; }
        [NotMapped()]
        public Boolean IsSelected { get; set; }
        [NotMapped()]
        public Boolean IsOpen { get; set; }
    }
}
