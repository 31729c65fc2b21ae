namespace LanviVel.Views
{
    /// <summary>
    /// Names of the MessagingCenter messages that the views subscribe to.
    /// </summary>
    public static class Message
    {
        /// <summary>Sent by the LoginViewModel when the data sync has finished without error.</summary>
        public const string SyncDataSuccessfully = "SyncDataSuccessfully";
    }
}
