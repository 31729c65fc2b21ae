/*
 * Groups the address, customer and order details of one order, plus a Geocode string, in a plain
 * object. Unlike the table classes, it has no Table or Key attribute, so it maps to no table by
 * itself.
 */
using System;
using System.ComponentModel;

namespace LormeTia
{
    public class GoogleMapsAddressInfo : INotifyPropertyChanged
    {
        public string AddressNotes { get; set; }
        public string AddressStreet { get; set; }
        public string City { get; set; }
        public string CustomerName { get; set; }
        public string Geocode { get; set; }
        public DateTime? OrderDateTime { get; set; }
        public string OrderDetails { get; set; }
        public int OrderId { get; set; }
        public double? OrderTotal { get; set; }
        public string Phone { get; set; }
        public string PostalCode { get; set; }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
