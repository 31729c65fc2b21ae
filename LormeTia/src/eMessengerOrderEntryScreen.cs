namespace LormeTia;

/// <summary>
/// What a MessengerOrderEntryScreen message tells the order entry screen.
/// </summary>
public enum eMessengerOrderEntryScreen : int
{
    BarMenuSelected,
    CategoryItemsChanged,
    ModifierViewModelIsVisibleChanged,
    RegularMenuSelected,
}
