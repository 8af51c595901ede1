/*
 * A log entry that adds nothing to the base. WriteLogEntry matches its exact type and tags its
 * line [APP] instead of a subsystem name.
 */
using System.Reflection;

namespace AlbeNo.Server.Logging.LogEntryTypes
{
    /// <summary>
    /// Summary description for SystemLogEntry.
    /// </summary>
    public class SystemLogEntry : cLogEntryBase
    {
        public SystemLogEntry(string vEntryText, System.DateTime vOccurenceMoment, object vSourceObject, MethodBase vSourceMethod, ELogEntryType vEntryType)
            :
            base(vEntryText, vOccurenceMoment, vSourceObject, vSourceMethod, vEntryType)
        {
        }

        /// <summary>
        /// Leaves the entry type at the base default, GenericNotification.
        /// </summary>
        public SystemLogEntry(string vEntryText, System.DateTime vOccurenceMoment, object vSourceObject, MethodBase vSourceMethod)
            :
            base(vEntryText, vOccurenceMoment, vSourceObject, vSourceMethod)
        {
        }
    }
}
