namespace LormeTia
{
    /// <summary>
    /// Reference class - Class is not the same as Database table class
    /// </summary>
    public class TransferOrderInfo
    {
        /// <summary>
        /// Transfer Order Type
        /// </summary>
        public enum TransferOrderType
        {
            /// <summary>
            /// Server Transfer Order
            /// </summary>
            ServerTransfer,
            /// <summary>
            /// Driver Transfer Order
            /// </summary>
            DriverTransfer
        }

        /// <summary>
        /// Plain auto-properties with no change notification; bindings will not see later edits to
        /// this object.
        /// </summary>
        public int TransferUserId { get; set; }
        public string TransferUserName { get; set; }
        /// <summary>
        /// Defaults to ServerTransfer, the first enum member, when not assigned.
        /// </summary>
        public TransferOrderType TransferType { get; set; }
    }
}
