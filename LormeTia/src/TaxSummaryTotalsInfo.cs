/*
 * Holds summary totals: order and guest counts; tax, discount, gratuity, surcharge, gift card,
 * delivery, container, account payment and deposit totals; the order maximum and minimum; and
 * three caption strings.
 */
using System;
using PropertyChanged;
using SettingsHelpers;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class TaxSummaryTotalsInfo
    {
        public int OrderCount { get; set; }
        public int GuestCount { get; set; }       
        /// <summary>
        /// Double here and the double used below are the same System.Double type.
        /// </summary>
        public Double TaxTotal { get; set; }
        public double BarTaxTotal { get; set; }
        public double DiscountTotal { get; set; }
        public double GratuitiesTotal { get; set; }
        public double TotalSales { get; set; }
        public double Subtotal { get; set; }
        public double SurchargeTotal { get; set; }
        public double GiftCardsSoldTotal { get; set; }
        /// <summary>
        /// GiftCardsSoldCount is a count of cards, while GiftCardsSoldTotal above it is an amount.
        /// </summary>
        public int GiftCardsSoldCount { get; set; }
        public double GiftCardsRedeemedTotal { get; set; }
        public double DeliveryChargesTotal { get; set; }
        public double TakeoutContainersTotal { get; set; }
        public double CustomerAccountPaymentsTotal { get; set; }
        public double BottleDepositsTotal { get; set; }
        public double OrderMaximum { get; set; }
        public double OrderMinimum { get; set; }
        public string TotalSalesSummaryDescription { get; set; }
        public string SubtotalSummaryDescription { get; set; }
        public string NetSalesSummaryDescription { get; set; }
    }
}
