// Stands in for the store's print server, the program beside the data service that prints what
// the tablets queue: kitchen tickets (PrepTickets not yet printed, saved by PrintPrepTickets),
// print jobs (TabletServerPrintJobs, handed out by TabletServer.PrintTabletServerPrintJobs) and
// customer receipts (TabletServerCustomerReceipts, handed out by PrintTabletServerCustomerReceipts).
// Every second it takes them and prints each through PosExtensions' _printJob (stubs/Printers
// here). The print server's own receipt layout is not in the code: a receipt is the order's lines
// and totals (as the settle screen works them out) in PosExtensions' receipt printer format.
// Beside it, every second, runs the data service's inventory run (InventoryUpdateUsage.UpdateUsage,
// 20 order lines a round): what the orders' lines use of their inventory items comes off stock;
// --DataService:InventoryRun=false leaves it off.
using System;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using LormeTia;
using Microsoft.AspNetCore.Builder;
using Microsoft.Extensions.Configuration;
using Microsoft.Extensions.Hosting;
using PosExtensions;

namespace DataService
{
    public static class PrintServer
    {
        public static void Start(WebApplication app)
        {
            var stopping = app.Lifetime.ApplicationStopping;
            var inventory = new PosExtensions.InventoryModule.InventoryUpdateUsage();
            var inventoryRun = app.Configuration.GetValue("DataService:InventoryRun", true);
            app.Lifetime.ApplicationStarted.Register(() => Task.Run(async () =>
            {
                while (!stopping.IsCancellationRequested)
                {
                    try { await PrintQueued(); } catch (Exception ex) { SettingsHelpers.ErrorLog.WriteErrorLog(ex); }
                    if (inventoryRun && !inventory.InProgress) await inventory.UpdateUsage();
                    try { await Task.Delay(1000, stopping); } catch (TaskCanceledException) { }
                }
            }));
        }

        static async Task PrintQueued()
        {
            var printer = new _printJob();
            using (var db = new AppDBContext())
            {
                foreach (var ticket in db.PrepTickets.Where(x => !x.IsPrinted).ToList())
                {
                    printer.SendPrintJob(PrepPrinterHelpers.PrepPrinterName(ticket.PrepPrinterId), ticket.PrepText, "Prep Order " + ticket.TicketId, false, ticket.PrepPrinterId, false);
                    ticket.IsPrinted = true;
                }
                db.SaveChanges();
            }
            foreach (var job in await TabletServer.PrintTabletServerPrintJobs() ?? Enumerable.Empty<TabletServerPrintJob>())
                printer.SendPrintJob(ReceiptPrinter.GetReceiptPrinterName(job.PrinterId), job.ReportText, job.DocumentName, false, job.PrinterId, false);
            foreach (var receipt in await TabletServer.PrintTabletServerCustomerReceipts() ?? Enumerable.Empty<TabletServerCustomerReceipt>())
                printer.SendPrintJob(ReceiptPrinter.GetReceiptPrinterName((int)receipt.PrinterId.GetValueOrDefault()), await Receipt(receipt.TicketId.GetValueOrDefault()), "Customer Receipt " + receipt.TicketId, false, (int)receipt.PrinterId.GetValueOrDefault(), false);
        }

        static async Task<string> Receipt(int orderId)
        {
            var order = await _settleScreenClasses.LoadOrderToSettle(orderId, false);
            var info = new CustomerReceiptInfo { SplitEvenCount = order.Split.GetValueOrDefault() };
            var text = ReceiptPrinter.PrintStoreInfo(await PosExtensions.Utilities.MiscUtilities.GetString("BusinessName")) + "Order #" + orderId + "\n";
            foreach (var item in await OrderEntry.GetOrderDetails(orderId, 30))
            {
                var line = item.Quantity + " " + item.ItemName;
                var price = string.Format("{0:0.00}", item.Price.GetValueOrDefault() * item.Quantity.GetValueOrDefault());
                text += line.PadRight(ReceiptPrinter.ReceiptLineLength() - price.Length) + price + "\n";
            }
            return text + ReceiptPrinter.SingleUnderline() + "\n" + ReceiptPrinter.PrintTotals("Subtotal", order.Subtotal.GetValueOrDefault(), info)
                + ReceiptPrinter.PrintTotals("Tax", order.TaxTotal.GetValueOrDefault(), info) + ReceiptPrinter.PrintTotals("Total", order.Total.GetValueOrDefault(), info);
        }
    }
}
