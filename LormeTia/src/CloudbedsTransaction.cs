/*
 * Records one logged exchange as an entity keyed by Id, with its type, request and response text,
 * status code and record id.
 */
namespace LormeTia
{
    using System;
    using System.ComponentModel.DataAnnotations;


    public partial class CloudbedsTransaction
    {
        public CloudbedsTransaction()
        {
        }


        [Key]
        public int Id { get; set; }

        public string TransactionType { get; set; }

        public string Request { get; set; }

        public string Response { get; set; }

        public string StatusCode { get; set; }

        public string RecordId { get; set; }

        /// <summary>
        /// Because TimeStamp is non-nullable, it stays DateTime.MinValue unless it is assigned.
        /// </summary>
        public DateTime TimeStamp { get; set; }

    }
}
