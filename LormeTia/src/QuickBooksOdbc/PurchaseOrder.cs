/*
 * Holds one purchase-order header as public get/set properties with no behaviour. The vendor and
 * ship-to addresses are flattened into five address lines plus city, state, postal code, country
 * and note, not nested objects. References such as vendor, class, site, template, terms, ship
 * method, currency and tax code are Id/Name string pairs. Line detail is kept only as one
 * LineItems string.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class PurchaseOrder
    {
        public string Id { get; set; }
        public DateTime TimeCreated { get; set; }
        public DateTime TimeModified { get; set; }
        public string EditSequence { get; set; }
        public int TxnNumber { get; set; }
        public string VendorId { get; set; }
        public string VendorName { get; set; }
        public string ClassId { get; set; }
        public string ClassName { get; set; }
        public string InventorySiteId { get; set; }
        public string InventorySiteName { get; set; }
        public string ShipToEntityId { get; set; }
        public string ShipToEntityName { get; set; }
        public string TemplateId { get; set; }
        public string TemplateName { get; set; }
        public DateTime TxnDate { get; set; }
        public string RefNumber { get; set; }
        /// <summary>
        /// The five VendorAddr lines and the ShipAddr lines are independent strings. Nothing here
        /// trims, orders or joins them.
        /// </summary>
        public string VendorAddr1 { get; set; }
        public string VendorAddr2 { get; set; }
        public string VendorAddr3 { get; set; }
        public string VendorAddr4 { get; set; }
        public string VendorAddr5 { get; set; }
        public string VendorCity { get; set; }
        public string VendorState { get; set; }
        public string VendorPostalCode { get; set; }
        public string VendorCountry { get; set; }
        public string VendorAddrNote { get; set; }
        public string ShipAddr1 { get; set; }
        public string ShipAddr2 { get; set; }
        public string ShipAddr3 { get; set; }
        public string ShipAddr4 { get; set; }
        public string ShipAddr5 { get; set; }
        public string ShipCity { get; set; }
        public string ShipState { get; set; }
        public string ShipPostalCode { get; set; }
        public string ShipCountry { get; set; }
        public string ShipAddrNote { get; set; }
        public string TermsId { get; set; }
        public string TermsName { get; set; }
        /// <summary>
        /// DueDate and ExpectedDate are non-nullable DateTime, so an unset date reads as
        /// DateTime.MinValue rather than null.
        /// </summary>
        public DateTime DueDate { get; set; }
        public DateTime ExpectedDate { get; set; }
        public string ShipMethodId { get; set; }
        public string ShipMethodName { get; set; }
        public string FOB { get; set; }
        /// <summary>
        /// TotalAmount is stored, not summed from the lines. TotalAmountInHomeCurrency is likewise
        /// not derived from ExchangeRate.
        /// </summary>
        public decimal TotalAmount { get; set; }
        public string CurrencyId { get; set; }
        public string CurrencyName { get; set; }
        public decimal TotalAmountInHomeCurrency { get; set; }
        /// <summary>
        /// IsManuallyClosed and IsFullyReceived are separate flags, and no rule links them.
        /// </summary>
        public bool IsManuallyClosed { get; set; }
        public bool IsFullyReceived { get; set; }
        public string Memo { get; set; }
        public string VendorMsg { get; set; }
        public bool IsToBePrinted { get; set; }
        public bool IsToBeEmailed { get; set; }
        public bool IsTaxIncluded { get; set; }
        public string SalesTaxCodeId { get; set; }
        public string SalesTaxCodeName { get; set; }
        public string Other1 { get; set; }
        public string Other2 { get; set; }
        public decimal ExchangeRate { get; set; }
        public string ExternalGUID { get; set; }
        public string LineItems { get; set; }
    }
}
