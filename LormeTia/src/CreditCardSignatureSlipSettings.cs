/*
 * Plain settings holder for credit card signature slips, with no logic. It holds five top and five
 * bottom text lines, three disclaimer lines, and one bool switch for each printable field, such as
 * card number, auth number, date, time or gratuity suggestions. Alongside these sit a numeric
 * SignatureLineMinimum, a processing fee with its description, and a VAT switch.
 */
namespace LormeTia;

public class CreditCardSignatureSlipSettings
	{
		public bool RemotePrintBarTabName { get; set; }

		public double SignatureLineMinimum { get; set; }

		public bool SignatureSlipBarTabName { get; set; }

		public string SignatureSlipDisclaimer1 { get; set; }

		public string SignatureSlipDisclaimer2 { get; set; }

		public string SignatureSlipDisclaimer3 { get; set; }

		public bool SignatureSlipPrintAuthNumber { get; set; }

		public bool SignatureSlipPrintBitmapLogo { get; set; }

		public bool SignatureSlipPrintCardIssuer { get; set; }

		public bool SignatureSlipPrintCardMember { get; set; }

		public bool SignatureSlipPrintCardNumber { get; set; }

		public bool SignatureSlipPrintCashierName { get; set; }

		public bool SignatureSlipPrintDate { get; set; }

		public bool SignatureSlipPrintExpirationDate { get; set; }

		public bool SignatureSlipPrintGratuitySuggestions { get; set; }

		public bool SignatureSlipPrintReferenceNumber { get; set; }

		public bool SignatureSlipPrintResult { get; set; }

		public bool SignatureSlipPrintSequenceNumber { get; set; }

		public bool SignatureSlipPrintSwipeType { get; set; }

		public bool SignatureSlipPrintTableName { get; set; }

		public bool SignatureSlipPrintTicketNumber { get; set; }

		public bool SignatureSlipPrintTime { get; set; }

		public bool SignatureSlipPrintTransactionId { get; set; }

		public bool SignatureSlipPrintTransactionType { get; set; }

		public bool SignatureSlipPrintUserName { get; set; }

		/// <summary>
		/// The bottom lines, like the top lines, are five separate numbered properties rather than
		/// a list, so adding a sixth line means adding a new property here.
		/// </summary>
		public string SignatureSlipBottomLine1 { get; set; }

		public string SignatureSlipBottomLine2 { get; set; }

		public string SignatureSlipBottomLine3 { get; set; }

		public string SignatureSlipBottomLine4 { get; set; }

		public string SignatureSlipBottomLine5 { get; set; }

		public string SignatureSlipTopLine1 { get; set; }

		public string SignatureSlipTopLine2 { get; set; }

		public string SignatureSlipTopLine3 { get; set; }

		public string SignatureSlipTopLine4 { get; set; }

		public string SignatureSlipTopLine5 { get; set; }

		public bool VatTax { get; set; }

		/// <summary>
		/// The fee is a plain double with no range check here, so zero and negative values are
		/// stored exactly as given.
		/// </summary>
		public double SignatureSlipProcessingFee { get; set; }

		public string SignatureSlipFeeDescription { get; set; }
	}
