/*
 * Restores which picker entry is selected on the phone order-entry page from a stored "level,text"
 * string kept on the view model's theme. The level picks which list to search and which view model
 * position to set. The text is the ID (or group code) to find. After a match attempt the level is
 * advanced by one (10 wraps to 1) and the pair is written back, so each call moves the stored
 * state one level on.
 */
using System.Linq;
using LormeTia;
using NormeVia.ViewModels.OrderEntry;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrderEntry;

public partial class ButtonsPage_Phone
{
    private bool _userDrivenChange = false;

    /// <summary>
    /// The level defaults to "1" and the index to -1, meaning not found. When the stored string is
    /// absent, only loadFirst and the text already in txtSelectedMenu drive the lookup, and nothing
    /// is written back at the end.
    /// </summary>
    private void RestoreSelectedPickerMenu(OrderEntryViewModel oevm, string? loadFirst)
    {
        var restoredSelectedMenuLevel = @"1"; //default
        var restoredSelectedMenuIndex = -1;

        if (oevm?.AppTheme?.OrderEntryScreenFunctions is not null)
        {
            // Split expects at least one comma: element 0 is the level and element 1 is the text
            // to match. A stored value with no comma makes the [1] index throw
            // IndexOutOfRangeException. Any commas after the first are ignored.
            var orderEntryScreenFunctions = oevm.AppTheme.OrderEntryScreenFunctions.Split(@",");
            restoredSelectedMenuLevel = orderEntryScreenFunctions[0];
            this.txtSelectedMenu.Text = orderEntryScreenFunctions[1];
        }

        // This replaces the stored string and takes the match text from the current order's button
        // menu ID. restoredSelectedMenuLevel keeps the value parsed above. Because the stored
        // string is now non-null, the write at the end overwrites loadFirst with "level,text".
        if (loadFirst is not null)
            (oevm.AppTheme.OrderEntryScreenFunctions, this.txtSelectedMenu.Text) =
                (loadFirst, oevm.CurrentOrderInfo.ButtonMenuId);

        // An empty or null text skips the lookup entirely. The level then stays as parsed and is
        // written back unchanged with an empty text.
        if (!string.IsNullOrEmpty(this.txtSelectedMenu.Text))
        {
            // A level string matching no case leaves both the level and every position untouched.
            switch (restoredSelectedMenuLevel)
            {
                case @"1":
                    restoredSelectedMenuLevel = @"2";

                    if (this.PickerMenus.ItemsSource is not null)
                    {
                        // Level 1 is the only case that searches PickerMenus; every later level
                        // searches PickerMenuItems. FindIndex returns the first match, so
                        // duplicate IDs resolve to the earliest visible entry.
                        restoredSelectedMenuIndex =
                            this.PickerMenus.VisibleItemsSource.ToList().FindIndex(x => x.ID == this.txtSelectedMenu.Text);

                        // On no match the view model position is left as it was, but the level
                        // still advances.
                        if (restoredSelectedMenuIndex != -1)
                            oevm.SelectedMenuPosition = restoredSelectedMenuIndex;
                    }
                    
                    break;
                // Example: stored "2,ABC" with ABC at visible index 4 sets
                // SelectedMenuItemPosition to 4 and stores "3,ABC".
                case @"2":
                    restoredSelectedMenuLevel = @"3";

                    if (this.PickerMenus.ItemsSource is not null)
                    {
                        restoredSelectedMenuIndex =
                            this.PickerMenuItems.VisibleItemsSource.ToList().FindIndex(x => x.ID ==
                                this.txtSelectedMenu.Text);

                        if (restoredSelectedMenuIndex != -1)
                            oevm.SelectedMenuItemPosition = restoredSelectedMenuIndex;
                    }
                    
                    break;
                case @"3":
                    restoredSelectedMenuLevel = @"4";

                    if (this.PickerMenus.ItemsSource is not null)
                    {
                        // Unlike the other levels, level 3 matches on GroupCode rather than ID and
                        // sets SelectedMenuItemNameItem.
                        restoredSelectedMenuIndex =
                            this.PickerMenuItems.VisibleItemsSource.ToList().FindIndex(x =>
                                x.GroupCode == this.txtSelectedMenu.Text);

                        if (restoredSelectedMenuIndex != -1)
                            oevm.SelectedMenuItemNameItem = restoredSelectedMenuIndex;
                    }
                    
                    break;
                case @"4":
                    restoredSelectedMenuLevel = @"5";

                    if (this.PickerMenus.ItemsSource is not null)
                    {
                        restoredSelectedMenuIndex =
                            this.PickerMenuItems.VisibleItemsSource.ToList().FindIndex(x =>
                                x.ID == this.txtSelectedMenu.Text);

                        if (restoredSelectedMenuIndex != -1)
                            oevm.SelectedMenuItemNameIndex = restoredSelectedMenuIndex;
                    }
                    
                    break;
                case @"5":
                    restoredSelectedMenuLevel = @"6";

                    if (this.PickerMenus.ItemsSource is not null)
                    {
                        restoredSelectedMenuIndex =
                            this.PickerMenuItems.VisibleItemsSource.ToList().FindIndex(x =>
                                x.ID == this.txtSelectedMenu.Text);

                        if (restoredSelectedMenuIndex != -1)
                            oevm.SelectedMenuItemModifierOne = restoredSelectedMenuIndex;
                    }
                    
                    break;
                case @"6":
                    restoredSelectedMenuLevel = @"7";

                    if (this.PickerMenus.ItemsSource is not null)
                    {
                        restoredSelectedMenuIndex =
                            this.PickerMenuItems.VisibleItemsSource.ToList().FindIndex(x =>
                                x.ID == this.txtSelectedMenu.Text);

                        if (restoredSelectedMenuIndex != -1)
                            oevm.SelectedMenuItemModifierTwo = restoredSelectedMenuIndex;
                    }
                    
                    break;
                case @"7":
                    restoredSelectedMenuLevel = @"8";

                    if (this.PickerMenus.ItemsSource is not null)
                    {
                        restoredSelectedMenuIndex =
                            this.PickerMenuItems.VisibleItemsSource.ToList().FindIndex(x =>
                                x.ID == this.txtSelectedMenu.Text);

                        if (restoredSelectedMenuIndex != -1)
                            oevm.SelectedMenuItemModifierThree = restoredSelectedMenuIndex;
                    }

                    break;
                case @"8":
                    restoredSelectedMenuLevel = @"9";

                    if (this.PickerMenus.ItemsSource is not null)
                    {
                        restoredSelectedMenuIndex =
                            this.PickerMenuItems.VisibleItemsSource.ToList().FindIndex(x =>
                                x.ID == this.txtSelectedMenu.Text);

                        if (restoredSelectedMenuIndex != -1)
                            oevm.SelectedMenuItemModifierFour = restoredSelectedMenuIndex;
                    }

                    break;
                case @"9":
                    restoredSelectedMenuLevel = @"10";

                    if (this.PickerMenus.ItemsSource is not null)
                    {
                        restoredSelectedMenuIndex =
                            this.PickerMenuItems.VisibleItemsSource.ToList().FindIndex(x =>
                                x.ID == this.txtSelectedMenu.Text);

                        if (restoredSelectedMenuIndex != -1)
                            oevm.SelectedMenuItemModifierFive = restoredSelectedMenuIndex;
                    }

                    break;
                // Level 10 is the last one; it advances back to "1" so the cycle restarts.
                case @"10":
                    restoredSelectedMenuLevel = @"1";

                    if (this.PickerMenus.ItemsSource is not null)
                    {
                        restoredSelectedMenuIndex =
                            this.PickerMenuItems.VisibleItemsSource.ToList().FindIndex(x =>
                                x.ID == this.txtSelectedMenu.Text);

                        if (restoredSelectedMenuIndex != -1)
                            oevm.SelectedMenuItemModifierSix = restoredSelectedMenuIndex;
                    }

                    break;
            }
        }

        // The write-back happens only if the stored string was non-null on entry or was set from
        // loadFirst. It stores the advanced level together with the current text, so the next call
        // continues from the next level.
        if (oevm?.AppTheme?.OrderEntryScreenFunctions is not null)
            oevm.AppTheme.OrderEntryScreenFunctions =
                $@"{restoredSelectedMenuLevel},{this.txtSelectedMenu.Text}";
    }
}
