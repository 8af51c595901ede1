/*
 * Holds what every log entry shares (text, moment, source object, source method and entry type)
 * and exposes them read-only through the ILogEntry properties. Subclasses set the fields through
 * these constructors, or, like cTextLineEntry, through the parameterless one followed by direct
 * writes to the protected fields.
 */
using System.Reflection;

namespace AlbeNo.Server.Logging.LogEntryTypes
{
    /// <summary>
    /// Summary description for cLogEntryBase.
    /// </summary>
    public abstract class cLogEntryBase : ILogEntry
    {
        protected MethodBase pvSourceMethod;
        protected object pvSourceObject;
        protected System.DateTime pvOccurenceMoment;
        protected ELogEntryType pvEntryType;
        protected string pvEntryText;

        /// <summary>
        /// Leaves the moment at DateTime's default and marks the entry Special; cTextLineEntry
        /// relies on this and sets only the text.
        /// </summary>
        protected cLogEntryBase()
        {
            pvEntryType = ELogEntryType.Special;
            pvEntryText = "";
            pvSourceObject = null;
            pvSourceMethod = null;
        }

        public cLogEntryBase(string vEntryText, System.DateTime vOccurenceMoment, object vSourceObject, MethodBase vSourceMethod)
        {
            // Trim is called on the text, so a null text throws here; "  ready  " is stored as
            // "ready".
            pvEntryText = vEntryText.Trim();
            pvOccurenceMoment = vOccurenceMoment;
            pvSourceObject = vSourceObject;
            pvSourceMethod = vSourceMethod;
            pvEntryType = ELogEntryType.GenericNotification;
        }

        /// <summary>
        /// Same as the other public constructor, except that the entry type is given instead of
        /// being fixed at GenericNotification.
        /// </summary>
        public cLogEntryBase(string vEntryText, System.DateTime vOccurenceMoment, object vSourceObject, MethodBase vSourceMethod, ELogEntryType vEntryType)
        {
            pvEntryText = vEntryText.Trim();
            pvOccurenceMoment = vOccurenceMoment;
            pvSourceObject = vSourceObject;
            pvSourceMethod = vSourceMethod;
            pvEntryType = vEntryType;
        }

        public MethodBase SourceMethod
        {
            get { return pvSourceMethod; }
        }

        public System.DateTime OccurenceMoment
        {
            get { return pvOccurenceMoment; }
        }

        public ELogEntryType EntryType
        {
            get { return pvEntryType; }
        }
		
        public string EntryText
        {
            get { return pvEntryText; }
        }

        public object SourceObject
        {
            get { return pvSourceObject; }
        }
    }
}
