/*
 * Carries one text message with its sender and recipient phone numbers, all as plain strings.
 */
using System.ComponentModel.DataAnnotations;

namespace LormeTia
{
    public class SmsInfo
    {
        public string FromPhone { get; set; }
        public string ToPhone { get; set; }
        public string Message { get; set; }
    }
}
