/*
 * Wraps a list of remote display log entries and a NewEntryAdded flag. The constructor starts the
 * list empty and the flag false.
 */
using System.Collections.Generic;

namespace LormeTia
{
    public class RemoteDisplayLogInfo
    {
        public RemoteDisplayLogInfo()
        {
            RemoteDisplayLogEntries = new List<RemoteDisplayLogEntry>();
            NewEntryAdded = false;
        }

        public List<RemoteDisplayLogEntry> RemoteDisplayLogEntries { get; set; }
        public bool NewEntryAdded { get; set; }
    }
}
