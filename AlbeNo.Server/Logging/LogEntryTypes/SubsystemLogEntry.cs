/*
 * A log entry that also carries a reference to the subsystem that produced it.
 * cLoggingSystem.WriteLogEntry follows that reference to the subsystem's short name and uses it as
 * the bracketed tag of the written line.
 */
using System.Reflection;
using AlbeNo.Server.SubsystemManagement;

namespace AlbeNo.Server.Logging.LogEntryTypes
{
    /// <summary>
    /// Summary description for SubsystemLogEntry.
    /// </summary>
    public class SubsystemLogEntry : cLogEntryBase
    {
        /// <summary>
        /// WriteLogEntry reads this as SourceSubsystem.Subsystem.ShortName, so it has to point at a
        /// subsystem by the time the entry is written.
        /// </summary>
        protected cSubsystemReference pvSourceSubsystem;

        public SubsystemLogEntry(string vEntryText, System.DateTime vOccurenceMoment, object vSourceObject, MethodBase vSourceMethod, cSubsystemReference vSourceSubsystem, ELogEntryType vEntryType)
            : base(vEntryText, vOccurenceMoment, vSourceObject, vSourceMethod, vEntryType)
        {
            pvSourceSubsystem = vSourceSubsystem;
        }

        /// <summary>
        /// Without an entry type, the base constructor marks the entry GenericNotification.
        /// </summary>
        public SubsystemLogEntry(string vEntryText, System.DateTime vOccurenceMoment, object vSourceObject, MethodBase vSourceMethod, cSubsystemReference vSourceSubsystem)
            : base(vEntryText, vOccurenceMoment, vSourceObject, vSourceMethod)
        {
            pvSourceSubsystem = vSourceSubsystem;
        }

        public cSubsystemReference SourceSubsystem
        {
            get { return pvSourceSubsystem;}
        }
    }
}
