/*
 * Gathers in one object everything needed to print a customer receipt: the order and its lines,
 * discounts, loyalty and customer data, payments, printer and font layout values, and a
 * CustomerReceiptText of labels. It has only auto-properties and no methods, so the code that
 * fills it decides which members are set and the code that reads it must cope with unset ones.
 */
using System.Collections.Generic;

namespace LormeTia;

public class CustomerReceiptInfo
{
    public Ticket Order { get; set; }

    /// <summary>
    /// No initializer, so this list and every other list here stays null until a caller assigns
    /// one.
    /// </summary>
    public List<TicketDetail> OrderDetails { get; set; }

    public int OrderItemCount { get; set; }

    public List<DiscountsLog> DiscountsLog { get; set; }

    public LoyaltyCardReceiptInfo LoyaltyCardInfo { get; set; }

    public Customer Customer { get; set; }

    public string PhoneNumberFormatted { get; set; }

    public ReceiptPrinterSettings PrinterSettings { get; set; }

    public List<short> EnumerateOrderGuests { get; set; }

    public List<ForeignCurrency> ForeignCurrencies { get; set; }

    public OrderType OrderType { get; set; }

    public bool VatTax { get; set; }

    public string UserFirstLastInitial { get; set; }

    public List<PriceByWeightList> PriceByWeightList { get; set; }

    public bool HouseAccount { get; set; }

    public bool RoomCharge { get; set; }

    public List<Tax> TaxRates { get; set; }

    public PhoneFormatSettings PhoneFormatSettings { get; set; }

    public string BarTabName { get; set; }

    /// <summary>
    /// Initialized so it is never null when left unset, unlike BarTabName and the other strings.
    /// </summary>
    public string CustomerAccountName { get; set; } = "";


    /// <summary>
    /// Reads as 1 rather than 0 when nothing assigns it.
    /// </summary>
    public int TabletServerPrinterId { get; set; } = 1;


    public List<Transaction> Transactions { get; set; }

    public double SplitEvenCount { get; set; }

    public double SplitEvenRoundingErrorFix { get; set; }

    public string SeatingChartName { get; set; }

    public CustomerReceiptText CustomerReceiptText { get; set; }

    public int PrintItemTaxType { get; set; }

    /// <summary>
    /// Three separate widths are kept, for order items, the header and general text
    /// (CharactersPerLine), and each is set on its own.
    /// </summary>
    public int CharactersPerLineOrderItem { get; set; }

    public int CharactersPerLineHeader { get; set; }

    public int SmallFont { get; set; }

    public int NormalFont { get; set; }

    public int OrderItemFont { get; set; }

    public int LargeFont { get; set; }

    public int JumboFont { get; set; }

    public int ReceiptPaperWidth { get; set; }

    public int CharactersPerLine { get; set; }

    public string FixedWidthFontName { get; set; }

    public bool IsRightToLeft { get; set; }

    public string BarcodeFontName { get; set; }

    public int LogoImageId { get; set; }
}
