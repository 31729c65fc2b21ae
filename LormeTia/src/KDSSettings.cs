/*
 * Gathers the remote display settings into one plain object with no logic. Its properties carry
 * Category and Display attributes, so an editor reading them can group the values under General
 * Settings, Notifications, Appearance and Email and SMS, each with a caption and help text.
 * Nothing is initialised here, so numbers start at 0, the flag at false and strings at null until
 * something loads them.
 */
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;

namespace LormeTia
{
    public class KDSSettings
    {
        [Category("General Settings")]
        [Display(Name = "Enabled", Description = "Check the box to enable the barcode scanner at all pos stations")]
        public bool IsEnabled { get; set; }

        /// <summary>
        /// Per its help text this is a pause in seconds after the Previous, Next or Lock button,
        /// during which screen updates stop; the separate refresh interval below sets the normal
        /// gap between updates.
        /// </summary>
        [Category("General Settings")]
        [Display(Name = "Screen Refresh Disable Interval", Description = "Time in seconds to disable screen updates when the Previous, Next or Lock button is pressed")]
        public int RemoteDisplayScreenRefreshDisableInterval { get; set; }

        [Category("General Settings")]
        [Display(Name = "Screen Refresh Interval", Description = "Time in seconds to pause between screen updates")]
        public int RemoteDisplayScreenRefreshInterval { get; set; }

        /// <summary>
        /// Holds the highest remote display id rather than a count of displays, so gaps in the
        /// numbering still have to be covered by this value; per the help text, ids above it can be
        /// skipped during order submission.
        /// </summary>
        [Category("General Settings")]
        [Display(Name = "Remote Displays In Use", Description = "Enter the highest remote display id. This value is used to speed up order submission, similar to disabling prep printers that are not in use.")]
        public int RemoteDisplaysInUse { get; set; }

        [Category("Notifications")]
        [Display(Name = "Default Sound", Description = "System sound to play when a new ticket is added to the list")]
        public int RemoteDisplayDefaultSound { get; set; }

        /// <summary>
        /// A value of 0 switches this alert colour off, per the help text; the late alert below has
        /// the same rule.
        /// </summary>
        [Category("Notifications")]
        [Display(Name = "Warning Alert Seconds", Description = "Seconds before warning alert color is used (set to 0 to disable)")]
        public int RemoteDisplayWarningAlertMinutes { get; set; }

        [Category("Notifications")]
        [Display(Name = "Late Alert Seconds", Description = "Seconds before late alert color is used (set to 0 to disable)")]
        public int RemoteDisplayLateAlertMinutes { get; set; }

        /// <summary>
        /// Colours are kept as plain strings; their format is left to the code that applies them.
        /// </summary>
        [Category("Appearance")]
        [Display(Name = "Late Color", Description = "Background color for late orders")]
        public string RemoteDisplayLateColor { get; set; }

        [Category("Appearance")]
        [Display(Name = "Late Text Color", Description = "Text color for late orders")]
        public string RemoteDisplayLateTextColor { get; set; }

        [Category("Appearance")]
        [Display(Name = "Menu Item Color", Description = "Remote display menu item text color")]
        public string RemoteDisplayMenuItemColor { get; set; }

        [Category("Appearance")]
        [Display(Name = "Modifier Color", Description = "Remote display modifier text color")]
        public string RemoteDisplayOptionalColor { get; set; }

        [Category("Appearance")]
        [Display(Name = "Screen Color", Description = "Background color for remote display main screen")]
        public string RemoteDisplayScreenColor { get; set; }

        [Category("Appearance")]
        [Display(Name = "Summary Color", Description = "Background color of summary view")]
        public string RemoteDisplaySummaryColor { get; set; }

        [Category("Appearance")]
        [Display(Name = "Summary Text Color", Description = "Ticket color of summary view")]
        public string RemoteDisplaySummaryTextColor { get; set; }

        [Category("Appearance")]
        [Display(Name = "Warning Color", Description = "Warning alert color for remote display main screen")]
        public string RemoteDisplayWarningColor { get; set; }

        [Category("Appearance")]
        [Display(Name = "Warning Text Color", Description = "Remote display footer warning font color")]
        public string RemoteDisplayWarningTextColor { get; set; }

        /// <summary>
        /// Kept as an int, not a bool, and the help text speaks of Email and/or SMS, so the meaning
        /// of each value rests with the code that reads it.
        /// </summary>
        [Category("Email and SMS")]
        [Display(Name = "Email SMS Trigger On OrderBumped", Description = "Specify whether to automatically send an Email and/or SMS order confirmation when an order is bumped on the remote display.")]
        public int EmailSMSTriggerOnOrderBumped { get; set; }

        [Category("Email and SMS")]
        [Display(Name = "Message Text", Description = "Enter the message to send for the email and/or SMS.")]
        public string EmailSMSTriggerOnOrderBumpedMessageBody { get; set; }

        [Category("Email and SMS")]
        [Display(Name = "Email Subject", Description = "Enter the email message subject.")]
        public string EmailSMSTriggerOnOrderBumpedMessageSubject { get; set; }
    }
}
