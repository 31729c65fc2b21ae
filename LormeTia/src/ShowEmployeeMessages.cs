/*
 * Empty class with no members; its type alone carries any meaning.
 */
namespace LormeTia;

public class ShowEmployeeMessages
{
}
