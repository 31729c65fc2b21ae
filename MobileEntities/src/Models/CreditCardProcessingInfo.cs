/*
 * Defines a record keyed by an integer Id that ties an integer Method and a TripId to a set of
 * Transactor string settings.
 */
using System.ComponentModel.DataAnnotations;

namespace MobileEntities.Models
{
    public class CreditCardProcessingInfo 
    {
        [Key]
        public int Id { get; set; }
        public  int Method { get; set; }
        /// <summary>
        /// Every string here starts as an empty string, so a new instance never holds null until a
        /// caller assigns one.
        /// </summary>
        public string TripId { get; set; } = string.Empty;
        public string TransactorComId { get; set; } = string.Empty;
        public string TransactorComKey { get; set; } = string.Empty;
        public string TransactorTransactionType { get; set; } = string.Empty;
        public string TransactorComWorkstation { get; set; } = string.Empty;
        public string TransactorRequestUrl { get; set; } = string.Empty;
        public string TransactorTerminalId { get; set; } = string.Empty;
        public string TransactorRetailerId { get; set; } = string.Empty;

    }
}
