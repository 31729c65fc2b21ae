/*
 * Entity for the AgeVerificationLog table, recording an age check with an optional method id,
 * ticket id, birthdate and a short description, plus a RowGuid and a sync flag. The constructor
 * fills in defaults, so a new entry starts unsynced and has its own GUID. The NotMapped members
 * carry store, merchant, method and result values that are never written to the table.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using PropertyChanged;

namespace LormeTia
{
    [Table("AgeVerificationLog")]
    public class AgeVerificationLog : INotifyPropertyChanged
    {
        #region references

        public AgeVerificationLog()
        {
            try
            {
                AgeVerificationMethod = new AgeVerificationMethod();
                Description = "";
                // A fresh GUID is made for each instance. When EF loads a row, it replaces this
                // GUID with the stored value.
                RowGuid = Guid.NewGuid();
                IsSynced = false;            

            }
            catch (Exception ex)
            {
                SettingsHelpers.ErrorLog.WriteErrorLog(ex);
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        #endregion

        #region selected values

        #endregion

        #region properties

        public int AgeVerificationLogId { get; set; }

        public int? AgeVerificationMethodId { get; set; }

        public int? TicketId { get; set; }

        /// <summary>
        /// smalldatetime keeps only minute precision, so any seconds are rounded when the value is
        /// saved.
        /// </summary>
        [Column(TypeName = "smalldatetime")]
        public DateTime? Birthdate { get; set; }

        [StringLength(25)]
        public string Description { get; set; }
        public Guid RowGuid { get; set; }
        public bool? IsSynced { get; set; }

        [NotMapped]
        public string StoreId { get; set; }

        [NotMapped]
        public string MerchantId { get; set; }

        [NotMapped]
        public AgeVerificationMethod AgeVerificationMethod { get; set; }

        [NotMapped]
        public int AgeVerified { get; set; }
        #endregion



    }
}
