/*
 * Holds summary figures for one customer's ordering history: order count, total spent, average,
 * minimum and maximum order, loyalty bonus, and first and last order dates.
 */
using System;
using System.ComponentModel;

namespace LormeTia;

public class CustomerStatisticsInfo : INotifyPropertyChanged
{
    public double AverageOrder { get; set; }

    public DateTime CustomerSince { get; set; }

    public DateTime LastOrder { get; set; }

    public double LoyaltyBonus { get; set; }

    public double MaximumOrder { get; set; }

    public double MinimumOrder { get; set; }

    public int OrderCount { get; set; }

    public double TotalSpent { get; set; }
    public event PropertyChangedEventHandler PropertyChanged;
}
