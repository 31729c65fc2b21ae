/*
 * Holds one note linked to a customer: the customer's id, a note id, a date, the note text and
 * created/modified times.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class CustomerNote
    {
        public string Id { get; set; }
        public DateTime TimeCreated { get; set; }
        public DateTime TimeModified { get; set; }
        public string CustomerId { get; set; }
        public string NoteId { get; set; }
        public DateTime Date { get; set; }
        public string Note { get; set; }
    }
}
