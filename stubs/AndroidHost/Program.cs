// Part of stubs/AndroidHost: the Android head's start (MainActivity's LoadApplication(new App())).
using System;
using System.Linq;
using System.Reflection;

namespace AndroidHost
{
    public static class Program
    {
        public static void Main()
        {
            // On a device the code knows it runs on Android (StartupParameters.IsAndroidDevice); here the
            // head gives it the "/Android" switch that stands in for that, however the host was started.
            typeof(Environment).GetField("s_commandLineArgs", BindingFlags.Static | BindingFlags.NonPublic)
                .SetValue(null, Environment.GetCommandLineArgs().Append("/Android").ToArray());
            new Host(Console.Out).Run(() => new LanviVel.App(), Console.In);
        }
    }
}
