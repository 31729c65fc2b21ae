using CommunityToolkit.Mvvm.Input;
using SettingsHelpers;
using System;
using System.ComponentModel;
using System.Diagnostics;

namespace LormeTia
{
    public class OpenDeliveryInfo : INotifyPropertyChanged
    {
        public OpenDeliveryInfo(int deliveryMapDistanceLimit)
        {
            try
            {
                this.Customer = new Customer();
            }
            catch (Exception ex)
            {
                ErrorLog.WriteErrorLog(ex, ".ctor", "C:\\Users\\builder\\Desktop\\Amigo9\\.Net Projects\\IxdeRia\\Unmapped\\OpenDeliveryInfo.cs", 18);
            }
        }

        double balanceDue;

        public double BalanceDue
        {
            get => balanceDue;

            set
            {
                if (balanceDue == value)
                    return;

                balanceDue = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(BalanceDue)));
            }
        }

        string balanceDueText;

        public string BalanceDueText
        {
            get => balanceDueText;

            set
            {
                if (string.Equals(balanceDueText, value, StringComparison.Ordinal))
                    return;

                balanceDueText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(BalanceDueText)));
            }
        }

        bool buttonIsSelected;

        public bool ButtonIsSelected
        {
            get => buttonIsSelected;

            set
            {
                if (buttonIsSelected == value)
                    return;

                buttonIsSelected = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(ButtonIsSelected)));
            }
        }

        Customer customer;

        public Customer Customer
        {
            get => customer;

            set
            {
                if (object.Equals(customer, value))
                    return;

                customer = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(Customer)));
            }
        }

        string iconFillColor;

        public string IconFillColor
        {
            get => iconFillColor;

            set
            {
                if (string.Equals(iconFillColor, value, StringComparison.Ordinal))
                    return;

                iconFillColor = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(IconFillColor)));
            }
        }

        string iconPathData;

        public string IconPathData
        {
            get => iconPathData;

            set
            {
                if (string.Equals(iconPathData, value, StringComparison.Ordinal))
                    return;

                iconPathData = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(IconPathData)));
            }
        }

        int orderId;

        public int OrderId
        {
            get => orderId; 

            set
            { 
                if (orderId == value)
                    return;

                orderId = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(OrderId)));
            }
        }

        int orderItemCount;

        public int OrderItemCount
        {
            get => orderItemCount;

            set
            {
                if (orderItemCount == value)
                    return;

                orderItemCount = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(OrderItemCount)));
            }
        }


        DateTime timeDateStamp;

        public DateTime TimeDateStamp
        {
            get => timeDateStamp;

            set
            {
                if (DateTime.Equals(timeDateStamp, value))
                    return;

                timeDateStamp = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(TimeDateStamp)));
            }
        }

        string timeDateStampText;

        public string TimeDateStampText
        {
            get => timeDateStampText;

            set
            {
                if (string.Equals(timeDateStampText, value, StringComparison.Ordinal))
                    return;

                timeDateStampText = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(TimeDateStampText)));
            }
        }

        string timeElapsed;

        public string TimeElapsed
        {
            get => timeElapsed;

            set
            {
                if (string.Equals(timeElapsed, value, StringComparison.Ordinal))
                    return;

                timeElapsed = value;
                OnPropertyChanged(new PropertyChangedEventArgs(nameof(TimeElapsed)));
            }
        }

        public event System.ComponentModel.PropertyChangedEventHandler? PropertyChanged;
        [System.CodeDom.Compiler.GeneratedCode("PropertyChanged.Fody", "4.1.0.0")]
        [System.Diagnostics.DebuggerNonUserCode]
        protected void OnPropertyChanged(System.ComponentModel.PropertyChangedEventArgs eventArgs)
        {
            PropertyChanged?.Invoke(this, eventArgs);
        }


    }
}
