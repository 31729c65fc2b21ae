using System;

namespace LormeTia.QuickBooksOdbc
{
    /// <summary>
    /// A movement of Amount from the TransferFrom account to the TransferTo account. Each account
    /// is a ListID and name pair, with its balance after the transfer.
    /// </summary>
    public class Transfer
    {
        public string Id { get; set; }
        public DateTime TimeCreated { get; set; }
        public DateTime TimeModified { get; set; }
        /// <summary>
        /// EditSequence is kept with Id so that a later modify request can send back the value it
        /// read.
        /// </summary>
        public string EditSequence { get; set; }
        /// <summary>
        /// TxnNumber is an int, while Id and EditSequence are strings.
        /// </summary>
        public int TxnNumber { get; set; }
        public DateTime TxnDate { get; set; }

        /// <summary>
        /// The From and To accounts are separate fields; nothing in this class stops them from
        /// naming the same account.
        /// </summary>
        public string TransferFromAccountId { get; set; }
        public string TransferFromAccountName { get; set; }

        /// <summary>
        /// The balance in the TransferFromAccountId account after the check is paid, in company file currency. 
        ///	Not valid if multicurrency is on.        
        /// </summary>
        public decimal FromAccountBalance { get; set; }

        public string TransferToAccountId { get; set; }
        public string TransferToAccountName { get; set; }

        /// <summary>
        /// The balance in the TransferToAccountId account after the check is paid, in company file currency. 
        ///	Not valid if multicurrency is on.        
        /// </summary>
        public decimal ToAccountBalance { get; set; }

        public string ClassId { get; set; }
        public string ClassName { get; set; }
        
        /// <summary>
        /// Decimal amount. The account balances above are also decimal, so sums made with them do
        /// not pick up binary rounding.
        /// </summary>
        public decimal Amount { get; set; }
        
        public string Memo { get; set; }
    }

}
