namespace LanviVel
{
    /// <summary>
    /// Texts and automation ids of the order entry actions page, which its XAML takes with
    /// x:Static.
    /// </summary>
    public static class AppResources
    {
        public const string ActionsPageTitle = "Actions";
        public const string ActionsPageTitleAutomationId = "ActionsPageTitle";
        public const string ActionsPage_TicketOptions = "Ticket Options";
        public const string ActionsPage_TicketOptionsAutomationId = "ActionsPageTicketOptions";
        public const string ActionsPage_AddNote = "Add Note";
        public const string ActionsPage_AddNoteAutomationId = "ActionsPageAddNote";
        public const string ActionsPage_Retail = "Retail";
        public const string ActionsPage_RetailAutomationId = "ActionsPageRetail";
    }
}
