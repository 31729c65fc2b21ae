/*
 * Holds two strings, Id and Name, with no table mapping or change notification.
 */
using System;

namespace LormeTia.QuickBooksOdbc
{
    public class Vendor
    {
        public string Id { get; set; }
        public string Name { get; set; }
    }
}
