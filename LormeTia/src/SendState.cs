namespace LormeTia;

/// <summary>
/// How far a guest check's items have gone to the kitchen.
/// </summary>
public enum SendState : int
{
    OutForFood,
}
