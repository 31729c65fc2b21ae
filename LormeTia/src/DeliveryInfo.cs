using PropertyChanged;
using System;
using System.Linq;

namespace LormeTia
{
    /// <summary>
    /// Fody weaves change notification into every auto-property here, so the screen updates when
    /// any field is set without hand-written setters.
    /// </summary>
    [AddINotifyPropertyChangedInterface]
    public class DeliveryInfo
    {
        /// <summary>
        /// Text fields are display strings kept beside the numeric and date fields; nothing in this
        /// class keeps the two in step, so whoever sets one must set the other.
        /// </summary>
        public string AmountText { get; set; }
        public bool Archived { get; set; }
        public int CustomerDetailsId { get; set; }
        public string CustomerNameText { get; set; }
        public string DateTimeText { get; set; }
        /// <summary>
        /// Money is held as double, so sums of these fields can carry small rounding error.
        /// </summary>
        public double DeliveryCharge { get; set; }
        public int DeliveryID { get; set; }
        public string DeliveryIDText { get; set; }
        public string DeliveryTimeText { get; set; }
        public double Discount { get; set; }
        public string DriverNameText { get; set; }
        public double GratuityAmount { get; set; }
        public string OrderIdText { get; set; }
        /// <summary>
        /// No total is computed here; OrderTotal, TaxTotal and Subtotal are stored as given and are
        /// not checked against Tax1..Tax3 or the charges.
        /// </summary>
        public double OrderTotal { get; set; }
        public double Subtotal { get; set; }
        public double SurchargeAmount { get; set; }
        public double Tax1 { get; set; }
        public double Tax2 { get; set; }
        public double Tax3 { get; set; }
        public double TaxTotal { get; set; }
        public int TicketId { get; set; }
        public DateTime TimeDateStamp { get; set; }
        /// <summary>
        /// TimeIn and TimeOut default to DateTime.MinValue until assigned.
        /// </summary>
        public DateTime TimeIn { get; set; }
        public string TimeInText { get; set; }
        public DateTime TimeOut { get; set; }
        public string TimeOutText { get; set; }
        public int UserId { get; set; }
        public bool Void { get; set; }
    }

    /// <summary>
    /// Plain settings holder without change notification, so bindings to it do not refresh when a
    /// value changes after load.
    /// </summary>
    public class DeliveryMapSettings
    {
        /// <summary>
        /// The selected interface to show internally
        /// </summary>
        public int DeliveryMapInterface { get; set; }
        /// <summary>
        /// Whether or not to display distance when using 3 column report customization
        /// </summary>
        public bool DeliveryMapDisplayDistance { get; set; } = false;
        /// <summary>
        /// Whether or not to print directions and stats when printing a delivery trip sheet
        /// </summary>
        public bool DeliveryTripTicketPrintDirections { get; set; } = false;
        /// <summary>
        /// The estimated minutes at a delivery stop
        /// </summary>
        public int DeliveryMapStopEstimate { get; set; }
        /// <summary>
        /// The google geocoding maps api key.  Necessary to convert driver location from coordinates to an address
        /// </summary>
        public string GoogleMapsGeocodingApiKey { get; set; }
        /// <summary>
        /// The google maps travel mode for https://developers.google.com/maps/documentation/javascript/directions#optimize
        /// </summary>
        public string GoogleMapsTravelMode { get; set; }
        /// <summary>
        /// The google maps units for https://developers.google.com/maps/documentation/javascript/directions#optimize
        /// </summary>
        public string GoogleMapsUnits { get; set; }
        /// <summary>
        /// The maximum distance in kilometers to still include a delivery stop in the route
        /// </summary>
        public int DeliveryMapDistanceLimit { get; set; } = 0;
        /// <summary>
        /// The google maps zoom level https://developers.google.com/maps/documentation/javascript/reference/map
        /// </summary>
        public int GoogleMapsZoomLevel { get; set; }
        /// <summary>
        /// The coordinates of the starter/end address in the format "latitude,longitude"
        /// </summary>
        public string GoogleMapsStartAddressCoordinates { get; set; }
        /// <summary>
        /// The string to append to delivery stops, i.e. ", City, State Zip Code:"
        /// </summary>
        public string DeliveryMapLocationSuffix { get; set; }
        /// <summary>
        /// The language of https://developers.google.com/maps/faq#languagesupport
        /// </summary>
        public string Language { get; set; }
    }
}
