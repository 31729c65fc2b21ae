/*
 * An empty class in the Unmapped namespace, with no table attributes.
 */
using System;

namespace LormeTia.Unmapped
{
    public class SerialPortSettings
    {
    }
}
