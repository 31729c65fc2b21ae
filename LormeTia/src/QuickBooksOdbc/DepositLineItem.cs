using System;

namespace LormeTia.QuickBooksOdbc
{
    /// <summary>
    /// Plain record for one line of a deposit; each line links back to its deposit through
    /// DepositId.
    /// </summary>
    public class DepositLineItem
    {
        // Core identifiers
        public string Id { get; set; } // ID
        public DateTime TimeCreated { get; set; } // TimeCreated
        public DateTime TimeModified { get; set; } // TimeModified

        // Deposit reference
        public string DepositId { get; set; } // DepositTxnLineID

        // Transaction details
        public string TxnType { get; set; } // TxnType
        /// <summary>
        /// TxnID and PaymentTxnLineID are plain strings; nothing here requires either one to be
        /// set.
        /// </summary>
        public string TxnID { get; set; } // TxnID
        public string PaymentTxnLineID { get; set; } // PaymentTxnLineID

        // Entity (customer/vendor)
        public string EntityId { get; set; } // EntityRefListID
        public string EntityName { get; set; } // EntityRefFullName

        // Account
        public string AccountId { get; set; } // AccountRefListID
        public string AccountName { get; set; } // AccountRefFullName

        // Payment details
        public string Memo { get; set; } // Memo
        public string CheckNumber { get; set; } // CheckNumber
        public string PaymentMethodId { get; set; } // PaymentMethodRefListID
        public string PaymentMethodName { get; set; } // PaymentMethodRefFullName

        // Classification
        public string ClassId { get; set; } // ClassRefListID
        public string ClassName { get; set; } // ClassRefFullName

        // Amount
        public decimal Amount { get; set; } // Amount
    }
}
