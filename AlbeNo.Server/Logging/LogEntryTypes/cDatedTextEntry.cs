/*
 * An untagged log entry of the default GenericNotification type, which WriteLogEntry prints as the
 * bracketed timestamp, a space and the text.
 */
using System.Reflection;

namespace AlbeNo.Server.Logging.LogEntryTypes
{
    /// <summary>
    /// Summary description for cDatedTextEntry.
    /// </summary>
    public class cDatedTextEntry : cLogEntryBase
    {
        public cDatedTextEntry(string vEntryText, System.DateTime vOccurenceMoment, object vSourceObject, MethodBase vSourceMethod) :
            base(vEntryText, vOccurenceMoment, vSourceObject, vSourceMethod)
        {
        }
    }
}
