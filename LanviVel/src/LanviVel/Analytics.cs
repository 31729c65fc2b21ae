/*
 * Declares an internal class in the LanviVel namespace that has no members.
 */
using LormeTia;
using Microsoft.AppCenter;
using Microsoft.AppCenter.Crashes;

namespace LanviVel
{
    internal class Analytics
    {
    }
}
