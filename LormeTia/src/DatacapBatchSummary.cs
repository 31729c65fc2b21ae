namespace LormeTia;

using PropertyChanged;

/// <summary>
/// Class used for Batch Summary viewmodel
/// </summary>
[AddINotifyPropertyChangedInterface]

public class DatacapBatchSummary
{
    /// <summary>
    /// Bach item count returned by the Batch Summary response
    /// </summary>
    public string BatchItemCount { get; set; }

    /// <summary>
    /// Batch number returned by the Batch Summary response
    /// </summary>
    public string BatchNo { get; set; }

    /// <summary>
    /// Command status
    /// </summary>
    public string CmdStatus { get; set; }

    /// <summary>
    /// Credit purchase amount
    /// </summary>
    public string CreditPurchaseAmount { get; set; }

    /// <summary>
    /// Credit purchase count
    /// </summary>
    public string CreditPurchaseCount { get; set; }

    /// <summary>
    /// Credit return amount
    /// </summary>
    public string CreditReturnAmount { get; set; }

    /// <summary>
    /// Credit return count
    /// </summary>
    public string CreditReturnCount { get; set; }

    /// <summary>
    /// Debit purchase amount
    /// </summary>
    public string DebitPurchaseAmount { get; set; }

    /// <summary>
    /// Debit purchase count
    /// </summary>
    public string DebitPurchaseCount { get; set; }

    /// <summary>
    /// Debit return amount
    /// </summary>
    public string DebitReturnAmount { get; set; }

    /// <summary>
    /// Debit return count
    /// </summary>
    public string DebitReturnCount { get; set; }

    /// <summary>
    /// DSIX return code
    /// </summary>
    public string DSIXReturnCode { get; set; }

    /// <summary>
    /// Merchant ID
    /// </summary>
    public string MerchantID { get; set; }

    /// <summary>
    /// Net batch total
    /// </summary>
    public string NetBatchTotal { get; set; }

    /// <summary>
    /// Response origin
    /// </summary>
    public string ResponseOrigin { get; set; }

    /// <summary>
    /// Text response
    /// </summary>
    public string TextResponse { get; set; }

    /// <summary>
    /// User trace data
    /// </summary>
    public string UserTraceData { get; set; }

    /// <summary>
    /// XML response
    /// </summary>
    public string XMLResponse { get; set; }
} // end public class DatacapBatchSummary
