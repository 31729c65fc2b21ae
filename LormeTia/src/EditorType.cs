namespace LormeTia;

/// <summary>
/// Which editor a LoadEditorMessage opens; the sender names it RegularMenuItem and the order entry screen MenuItems, so both names are one value.
/// </summary>
public enum EditorType : int
{
    RegularMenuItem,
    MenuItems = RegularMenuItem,
}
