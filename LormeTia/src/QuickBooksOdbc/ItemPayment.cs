/*
 * Holds one payment item record as settable properties: name, description, class, the deposit-to
 * account and a payment method. Each reference is kept as an Id/Name string pair.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class ItemPayment
    {
        public string Id { get; set; }
        public DateTime TimeCreated { get; set; }
        public DateTime TimeModified { get; set; }
        public string EditSequence { get; set; }
        public string Name { get; set; }
        public string BarCode { get; set; }
        public bool IsActive { get; set; }
        public string ClassId { get; set; }
        public string ClassName { get; set; }
        public string ItemDesc { get; set; }
        public string DepositToAccountId { get; set; }
        public string DepositToAccountName { get; set; }
        public string PaymentMethodId { get; set; }
        public string PaymentMethodName { get; set; }
        public string ExternalGUID { get; set; }
    }
}
