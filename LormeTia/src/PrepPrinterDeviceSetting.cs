/*
 * Holds the configuration of one prep printer as a model that reports its own changes. Each setter
 * compares the incoming value with its backing field and, only when they differ, stores the value
 * and calls OnPropertyChanged with the property's name, which raises PropertyChanged for bound
 * views. Attributes mark the persisted properties, keyed by Id, and give most of them Category and
 * Display metadata for a settings editor. NotMapped properties hold in-memory display state only.
 * Properties may be set in any order.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace LormeTia
{
    public class PrepPrinterDeviceSetting : INotifyPropertyChanged
    {
        /// <summary>
        /// Backing field for Id. Every setter here stores the value before it notifies, so a
        /// handler that reads the property inside PropertyChanged already sees the new value.
        /// </summary>
        int id;
        /// <summary>
        /// [Key] marks Id as the primary key for data-annotation mapping. ReadOnly(true) asks
        /// property-grid style editors to show the value without allowing edits, but the setter
        /// still accepts any value assigned from code.
        /// </summary>
        [Key]
        [ReadOnly(true)]
        [Category("General Settings")]
        [Display(Description = "Prep Printer Identifier")]
        public int Id
        {
            get => id;
            set
            {
                // Returning early on an equal value means assigning the current value never fires
                // PropertyChanged, so a two-way binding that writes back the same value does not
                // start a refresh cycle.
                if (id == value)
                    return;
                id = value;
                OnPropertyChanged(nameof(Id));
            }
        }

        private int prepPrinterId;
        /// <summary>
        /// Shares Id's description text but has its own backing field, so setting one never changes
        /// the other.
        /// </summary>
        [ReadOnly(true)]
        [Category("General Settings")]
        [Display(Description = "Prep Printer Identifier")]
        public int PrepPrinterId
        {
            get => prepPrinterId;
            set
            {
                if (prepPrinterId == value)
                    return;
                prepPrinterId = value;
                OnPropertyChanged(nameof(PrepPrinterId));
            }
        }


        bool isEnabled;
        [Category("General Settings")]
        [Display(Name = "Enabled", Description = "Check the box to enable the prep printer")]
        public bool IsEnabled
        {
            get => isEnabled;
            set
            {
                if (isEnabled == value)
                    return;
                isEnabled = value;
                OnPropertyChanged(nameof(IsEnabled));
            }
        }

        string printerName;
        [Category("General Settings")]
        [Display(Name = "Windows Printer Name", Description = "Select the printer. If the printer does not appear on the list, open the Windows Devices and Printers folder to verify that the printer is installed and enabled.")]
        public string PrinterName
        {
            get => printerName;
            set
            {
                // The static string.Equals compares ordinally and accepts nulls. Null against null
                // counts as equal and returns early, while null against an empty string counts as
                // a change and raises the event.
                if (string.Equals(printerName,value))
                    return;
                printerName = value;
                OnPropertyChanged(nameof(PrinterName));
            }
        }

        string friendlyName;
        [Category("General Settings")]
        [Display(Name = "Friendly Name", Description = "Enter a short description to appear on the menu item editor, menu items list and MISC item screen")]
        public string FriendlyName
        {
            get => friendlyName;
            set
            {
                if (string.Equals(friendlyName,value))
                    return;
                friendlyName = value;
                OnPropertyChanged(nameof(FriendlyName));
            }
        }

        private int printerType;
        [Category("General Settings")]
        [Display(Name = "Printer Type", Description = "Select the printer type.")]
        public int PrinterType
        {
            get => printerType;
            set
            {
                if (printerType == value)
                    return;
                printerType = value;
                OnPropertyChanged(nameof(PrinterType));
            }
        }

        int fontSize;
        [Category("Font Settings")]
        [Display(Name = "Font Size", Description = "Select the font size")]
        public int FontSize
        {
            get => fontSize;
            set
            {
                if (fontSize == value)
                    return;
                fontSize = value;
                OnPropertyChanged(nameof(FontSize));
            }
        }

        /// <summary>
        /// Like FontSize and PrinterType, the setter performs no range check, so 0 or a negative
        /// number is stored and notified like any other value.
        /// </summary>
        int codePage;
        [Category("Font Settings")]
        [Display(Name = "Code Page", Description = "Enter the numeric code page")]
        public int CodePage
        {
            get => codePage;
            set
            {
                if (codePage == value)
                    return;
                codePage = value;
                OnPropertyChanged(nameof(CodePage));
            }
        }

        /// <summary>
        /// This flag and LineFeedCutCommand are stored independently. Neither setter clears or
        /// requires the other, so the flag can be true while the command text is null.
        /// </summary>
        bool separateLineFeedCutCommand;
        [Category("Commands")]
        [Display(Name = "Line Feed Cut Command Enabled", Description = "Check the box to enable the separate line feed cut command. Enter the command below.")]
        public bool SeparateLineFeedCutCommand
        {
            get => separateLineFeedCutCommand;
            set
            {
                if (separateLineFeedCutCommand == value)
                    return;
                separateLineFeedCutCommand = value;
                OnPropertyChanged(nameof(SeparateLineFeedCutCommand));
            }
        }

        string lineFeedCutCommand;
        [Category("Commands")]
        [Display(Name = "Line Feed Cut Command", Description = "Enter the custom line feed cut command. Typically used for non standard printers.")]
        public string LineFeedCutCommand
        {
            get => lineFeedCutCommand;
            set
            {
                if (string.Equals(lineFeedCutCommand,value))
                    return;
                lineFeedCutCommand = value;
                OnPropertyChanged(nameof(LineFeedCutCommand));
            }
        }

        string postPrintCommand;
        [Category("Commands")]
        [Display(Name = "Post Print Command", Description = "Enter the command to send after the prep ticket is printed. This command is typically used to sound an external buzzer.")]
        public string PostPrintCommand
        {
            get => postPrintCommand;
            set
            {
                if (string.Equals(postPrintCommand,value))
                    return;
                postPrintCommand = value;
                OnPropertyChanged(nameof(PostPrintCommand));
            }
        }


        string headerText;
        /// <summary>
        /// [NotMapped] keeps this property and the three after it out of the persisted schema.
        /// Their values exist only on the in-memory instance and start at their defaults whenever
        /// an instance is loaded.
        /// </summary>
        [NotMapped]
        public string HeaderText
        {
            get => headerText;
            set
            {
                if (string.Equals(headerText,value))
                    return;
                headerText = value;
                OnPropertyChanged(nameof(HeaderText));
            }
        }


        string selectPrinterText;
        [NotMapped]
        public string SelectPrinterText
        {
            get => selectPrinterText;
            set
            {
                if (string.Equals(selectPrinterText,value))
                    return;
                selectPrinterText = value;
                OnPropertyChanged(nameof(SelectPrinterText));
            }
        }

        bool isSelected;
        [NotMapped]
        public bool IsSelected
        {
            get => isSelected;
            set
            {
                if (isSelected == value)
                    return;
                isSelected = value;
                OnPropertyChanged(nameof(IsSelected));
            }
        }

        bool visible;
        [NotMapped]
        public bool Visible
        {
            get => visible;

            set
            {
                if (visible == value)
                    return;
                visible = value;
                OnPropertyChanged(nameof(Visible));
            }
        }

        /// <summary>
        /// IsSynced, StoreId, MerchantId and RowGuid have no Category or Display attributes and are
        /// not NotMapped. They are persisted but carry none of the grouped editor metadata.
        /// </summary>
        bool isSynced;
        public bool IsSynced
        {
            get => isSynced;
            set
            {
                if (isSynced == value)
                    return;
                isSynced = value;
                OnPropertyChanged(nameof(IsSynced));
            }
        }

        string storeId;
        public string StoreId
        {
            get => storeId;
            set
            {
                if (string.Equals(storeId,value))
                    return;
                storeId = value;
                OnPropertyChanged(nameof(StoreId));
            }
        }

        string merchantId;
        public string MerchantId
        {
            get => merchantId;
            set
            {
                if (string.Equals(merchantId, value))
                    return;
                merchantId = value;
                OnPropertyChanged(nameof(MerchantId));
            }
        }

        Guid rowGuid;

        public Guid RowGuid
        {
            get => rowGuid;
            set
            {
                // Guid equality compares the value, so assigning an equal Guid taken from another
                // source raises no notification.
                if (rowGuid == value)
                    return;
                rowGuid = value;
                OnPropertyChanged(nameof(RowGuid));
            }
        }

        /// <summary>
        /// The null-conditional invoke reads the event delegate once, so with no subscribers it
        /// does nothing, and a handler removed between the check and the call cannot cause a
        /// NullReferenceException. Because the method is virtual, a subclass can react to changes
        /// and should call the base method to keep listeners informed.
        /// </summary>
        protected virtual void OnPropertyChanged(string PropertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(PropertyName));
        }

        /// <summary>
        /// Raised with this instance as sender. Handlers run synchronously inside the setter that
        /// changed the value.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;
    }

}
