/*
 * Carries a language id as a plain int, zero unless it is set.
 */
namespace LormeTia;

public class UpdateTranslationsMessage
{
#region Public Properties

    public int LanguageId { get; set; }

#endregion Public Properties
}
