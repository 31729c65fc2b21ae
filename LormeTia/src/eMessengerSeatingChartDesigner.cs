namespace LormeTia;

/// <summary>
/// What a MessengerSeatingChartDesigner message asks the seating chart screens to do.
/// </summary>
public enum eMessengerSeatingChartDesigner : int
{
    CheckIn,
    Designer,
    LoadSeatingChart,
    TableCombine2,
    TableDeleteCancel,
    TableInUseVoid,
    TableTransfer,
    Table_ModeCombo3,
    ToggleCheckBoxChecked,
}
