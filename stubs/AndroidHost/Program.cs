// Part of stubs/AndroidHost: the Android head's start (MainActivity's LoadApplication(new App())).
using System;

namespace AndroidHost
{
    public static class Program
    {
        public static void Main()
        {
            new Host(Console.Out).Run(() => new LanviVel.App(), Console.In);
        }
    }
}
