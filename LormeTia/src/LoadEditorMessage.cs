/*
 * Carries an EditorType together with a row Guid, both plain settable properties.
 */
namespace LormeTia;

public class LoadEditorMessage
{
#region Public Properties

    public EditorType EditorType { get; set; }
    public System.Guid RowGuid { get; set; }

#endregion Public Properties
}
