// Stands in for the card terminal itself (Datacap DC Direct, device type 0): it reads the
// request's TranCode and answers as a terminal does, from the request and what it has approved
// before. Its pad "reads" one card (CardTerminal:Card). Rules of this stand-in:
// - EMVSale / EMVPreAuth: approved with an authorisation code and a new record number, unless the
//   amount is above CardTerminal:DeclineAbove (then "Declined", text DECLINED); EMVZeroAuth approves 0.
//   These and EMVReturn carry the receipt's lines in PrintData (<Line1>.SALE</Line1>, one a line):
//   the kind, the card, amount and total, the result and, when approved, the authorisation code.
// - AdjustByRecordNo (tip) and PreAuthCaptureByRecordNo: the record's gratuity becomes the request's
//   Gratuity and its authorised amount purchase + gratuity; an unknown or voided record is an Error.
// - VoidSaleByRecordNo / VoidReturnByRecordNo: voids a record of the open batch; an unknown, voided
//   or already settled record is an Error. EMVReturn: a refund of the amount to the card.
// - EMVVoiceAuth: Success with the authorisation code that the caller was given by phone (Error
//   without one). Admin BatchSummary: the open batch's number, count and net total; BatchClose:
//   Success when the figures sent match the open batch, which is then closed and the next one opened.
// - EMVParamDownload and EMVPadReset: Success; anything else: Error, INVALID TRANSACTION.
// The reply is an RStream with CmdStatus as a direct child, as DatacapHelpers reads it.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Security;
using System.Text;
using System.Text.RegularExpressions;

namespace CardTerminal
{
    public class Terminal
    {
        readonly decimal declineAbove;
        readonly string card;
        readonly List<TerminalRecord> journal = new List<TerminalRecord>();
        int batchNo = 1;
        int counter;
        List<string> printLines;

        public Terminal(decimal declineAbove, string card)
        {
            this.declineAbove = declineAbove;
            this.card = card;
        }

        /// <summary>What it has answered, one line a request: its TranCode, CmdStatus and TextResponse.</summary>
        public List<string> Answered { get; } = new List<string>();

        /// <summary>The reply to one request, as the terminal sends it back.</summary>
        public string Answer(string request)
        {
            lock (journal)
            {
                counter++;
                printLines = new List<string>();
                var tranCode = Tag(request, "TranCode");
                var reply = new Dictionary<string, string>
                {
                    ["ResponseOrigin"] = "Processor",
                    ["DSIXReturnCode"] = "000000",
                    ["MerchantID"] = Tag(request, "MerchantID"),
                    ["TranCode"] = tranCode,
                    ["InvoiceNo"] = Tag(request, "InvoiceNo"),
                    ["OperatorID"] = Tag(request, "OperatorID"),
                    ["SequenceNo"] = Tag(request, "SequenceNo"),
                    ["UserTraceData"] = Tag(request, "UserTraceData")
                };
                switch (tranCode)
                {
                    case "EMVSale": case "EMVPreAuth": case "EMVZeroAuth": case "EMVReturn":
                        NewPayment(request, tranCode, reply); break;
                    case "AdjustByRecordNo": case "PreAuthCaptureByRecordNo": case "PreAuthCapture":
                        Adjust(request, reply); break;
                    case "VoidSaleByRecordNo": case "VoidReturnByRecordNo":
                        Void(request, reply); break;
                    case "EMVVoiceAuth":
                        var code = Tag(request, "AuthCode");
                        Status(reply, code.Length > 0 ? "Success" : "Error", code.Length > 0 ? "VOICE AUTH ACCEPTED" : "AUTH CODE REQUIRED");
                        reply["AuthCode"] = code;
                        reply["Purchase"] = Tag(request, "Purchase");
                        break;
                    case "BatchSummary":
                        Status(reply, "Success", "BATCH SUMMARY");
                        BatchFigures(reply); break;
                    case "BatchClose":
                        CloseBatch(request, reply); break;
                    case "EMVParamDownload":
                        Status(reply, "Success", "PARAMETERS DOWNLOADED"); break;
                    case "EMVPadReset":
                        Status(reply, "Success", "RESET"); break;
                    default:
                        Status(reply, "Error", "INVALID TRANSACTION"); break;
                }
                Answered.Add(tranCode + " " + reply["CmdStatus"] + " " + reply["TextResponse"]);
                var xml = new StringBuilder("<?xml version=\"1.0\"?>\r\n<RStream>\r\n");
                foreach (var field in reply)
                    xml.Append('<').Append(field.Key).Append('>').Append(SecurityElement.Escape(field.Value)).Append("</").Append(field.Key).Append(">\r\n");
                if (printLines.Count > 0)
                {
                    xml.Append("<PrintData>\r\n");
                    for (var i = 0; i < printLines.Count; i++)
                        xml.Append("<Line").Append(i + 1).Append(">.").Append(SecurityElement.Escape(printLines[i])).Append("</Line").Append(i + 1).Append(">\r\n");
                    xml.Append("</PrintData>\r\n");
                }
                return xml.Append("</RStream>\r\n").ToString();
            }
        }

        void NewPayment(string request, string tranCode, Dictionary<string, string> reply)
        {
            var purchase = Amount(request, "Purchase");
            var record = new TerminalRecord
            {
                RecordNo = "RN" + counter.ToString("D4") + Tag(request, "InvoiceNo"),
                AuthCode = (100000 + (counter * 7919 + (int)(purchase * 100)) % 900000).ToString(CultureInfo.InvariantCulture),
                RefNo = Tag(request, "RefNo").Length > 0 ? Tag(request, "RefNo") : counter.ToString(CultureInfo.InvariantCulture),
                InvoiceNo = Tag(request, "InvoiceNo"),
                TranType = Tag(request, "TranType").Length > 0 ? Tag(request, "TranType") : "Credit",
                Kind = tranCode == "EMVPreAuth" ? "PreAuth" : tranCode == "EMVReturn" ? "Return" : "Sale",
                Purchase = tranCode == "EMVZeroAuth" ? 0 : purchase,
                BatchNo = batchNo
            };
            record.Authorize = record.Purchase;
            Card(reply);
            printLines.AddRange(new[] { record.Kind.ToUpperInvariant(), reply["CardType"] + " " + reply["AcctNo"], "AMOUNT: " + Money(record.Purchase), "TOTAL: " + Money(record.Purchase) });
            if (record.Purchase > declineAbove)
            {
                Status(reply, "Declined", "DECLINED");
                reply["Purchase"] = Money(record.Purchase);
                reply["Authorize"] = Money(0);
                printLines.Add("DECLINED");
                return;
            }
            journal.Add(record);
            Status(reply, "Approved", "APPROVED");
            Record(record, reply);
            printLines.Add("APPROVED");
            printLines.Add("AUTH CODE: " + record.AuthCode);
        }

        void Adjust(string request, Dictionary<string, string> reply)
        {
            var record = Find(request);
            Card(reply);
            if (record == null || record.Voided || record.Kind == "Return")
            {
                Status(reply, "Error", record == null ? "RECORD NOT FOUND" : "RECORD CANNOT BE ADJUSTED");
                return;
            }
            record.Gratuity = Amount(request, "Gratuity");
            record.Authorize = record.Purchase + record.Gratuity;
            record.Kind = "Sale";
            Status(reply, "Approved", "APPROVED");
            Record(record, reply);
        }

        void Void(string request, Dictionary<string, string> reply)
        {
            var record = Find(request);
            Card(reply);
            if (record == null || record.Voided || record.BatchNo != batchNo)
            {
                Status(reply, "Error", record == null ? "RECORD NOT FOUND" : record.Voided ? "ALREADY VOIDED" : "BATCH CLOSED");
                return;
            }
            record.Voided = true;
            Status(reply, "Approved", "APPROVED");
            Record(record, reply);
        }

        void CloseBatch(string request, Dictionary<string, string> reply)
        {
            var open = Open();
            var total = NetTotal(open);
            if (Tag(request, "BatchNo") != batchNo.ToString(CultureInfo.InvariantCulture) ||
                Tag(request, "BatchItemCount") != open.Count.ToString(CultureInfo.InvariantCulture) || Amount(request, "NetBatchTotal") != total)
            {
                Status(reply, "Error", "BATCH OUT OF BALANCE");
                BatchFigures(reply);
                return;
            }
            Status(reply, "Success", "BATCH CLOSED");
            BatchFigures(reply);
            batchNo++;
        }

        void BatchFigures(Dictionary<string, string> reply)
        {
            var open = Open();
            reply["BatchNo"] = batchNo.ToString(CultureInfo.InvariantCulture);
            reply["BatchItemCount"] = open.Count.ToString(CultureInfo.InvariantCulture);
            reply["NetBatchTotal"] = Money(NetTotal(open));
            foreach (var type in new[] { "Credit", "Debit" })
            {
                var purchases = open.Where(x => x.TranType == type && x.Kind != "Return").ToList();
                var returns = open.Where(x => x.TranType == type && x.Kind == "Return").ToList();
                reply[type + "PurchaseCount"] = purchases.Count.ToString(CultureInfo.InvariantCulture);
                reply[type + "PurchaseAmount"] = Money(purchases.Sum(x => x.Authorize));
                reply[type + "ReturnCount"] = returns.Count.ToString(CultureInfo.InvariantCulture);
                reply[type + "ReturnAmount"] = Money(returns.Sum(x => x.Authorize));
            }
        }

        List<TerminalRecord> Open() => journal.Where(x => x.BatchNo == batchNo && !x.Voided).ToList();

        static decimal NetTotal(List<TerminalRecord> records) => records.Sum(x => x.Kind == "Return" ? -x.Authorize : x.Authorize);

        TerminalRecord Find(string request) => journal.FirstOrDefault(x => x.RecordNo == Tag(request, "RecordNo"));

        void Card(Dictionary<string, string> reply)
        {
            reply["AcctNo"] = new string('X', Math.Max(0, card.Length - 4)) + card.Substring(Math.Max(0, card.Length - 4));
            reply["ExpDate"] = "XXXX";
            reply["CardType"] = card.StartsWith("4") ? "VISA" : card.StartsWith("5") ? "M/C" : card.StartsWith("3") ? "AMEX" : "DCVR";
            reply["CardholderName"] = "CARDHOLDER/TEST";
        }

        static void Record(TerminalRecord record, Dictionary<string, string> reply)
        {
            reply["AuthCode"] = record.AuthCode;
            reply["CaptureStatus"] = record.Kind == "PreAuth" ? "" : "Captured";
            reply["RefNo"] = record.RefNo;
            reply["Purchase"] = Money(record.Purchase);
            reply["Authorize"] = Money(record.Authorize);
            reply["Gratuity"] = Money(record.Gratuity);
            reply["AcqRefData"] = "K" + record.RecordNo;
            reply["ProcessData"] = "|" + record.AuthCode + "|" + record.BatchNo;
            reply["RecordNo"] = record.RecordNo;
        }

        static void Status(Dictionary<string, string> reply, string cmdStatus, string text)
        {
            reply["CmdStatus"] = cmdStatus;
            reply["TextResponse"] = text;
        }

        static string Money(decimal amount) => amount.ToString("0.00", CultureInfo.InvariantCulture);

        static decimal Amount(string request, string name) =>
            decimal.TryParse(Tag(request, name).Replace(",", ""), NumberStyles.Number, CultureInfo.InvariantCulture, out var amount) ? amount : 0;

        /// <summary>The text of the first element of that name anywhere in the request, trimmed.</summary>
        static string Tag(string request, string name)
        {
            var match = Regex.Match(request ?? "", "<" + name + ">(.*?)</" + name + ">", RegexOptions.Singleline);
            return match.Success ? match.Groups[1].Value.Trim() : "";
        }
    }
}
