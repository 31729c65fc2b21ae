/*
 * Holds one text or email message with its subject, body, recipient field, send flag, server
 * response and timestamp, linked to a user, station, store and merchant by plain fields.
 */
using PropertyChanged;
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class TextMessage : INotifyPropertyChanged
    {
        [Key]
        public int TextMessageId { get; set; }

        public string Subject { get; set; }

        public string MessageBody { get; set; }

        public string EmailPhone { get; set; }

        public bool IsSms { get; set; }

        public bool Sent { get; set; }

        public string ServerResponse { get; set; }

        public DateTime TimeDateStamp { get; set; }

        public int UserId { get; set; }

        public int PosStationId { get; set; }

        public Guid RowGuid { get; set; }

        /// <summary>
        /// Unlike Temperature, IsSynced here is a plain bool and cannot be null.
        /// </summary>
        public bool IsSynced { get; set; }

        public string StoreId { get; set; }

        public string MerchantId { get; set; }

        /// <summary>
        /// This field and the two below it are not mapped, so they are not stored with the record.
        /// </summary>
        [NotMapped]
        public string SmsPhone { get; set; }

        [NotMapped]
        public string EmailReplyToAddress { get; set; }
        
        [NotMapped]
        public string EmailReplyToName { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
