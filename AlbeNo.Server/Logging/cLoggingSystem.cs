/*
 * Runs logging as a server subsystem. It keeps every accepted entry in memory and, through
 * WriteLogEntry, formats one text line per entry and sends it to each registered logger. Both
 * lists are created in pmInitialize, and the status checks in AddLogEntry and WriteLogEntry drop
 * entries until initialization finishes and again once disposal begins. Subsystems reach it
 * through the host's LoggingSystem property whenever their status changes.
 */
using System;
using System.Collections;
using AlbeNo.Server.Logging.LogEntryTypes;
using AlbeNo.Server.SubsystemManagement;

namespace AlbeNo.Server.Logging
{
    /// <summary>
    /// Summary description for cLoggingSystem.
    /// </summary>
    public class cLoggingSystem : cServerSubsystemBase
    {
        /// <summary>
        /// Holds IPlainTextLogger objects. It is created in pmInitialize, so loggers can be added
        /// only after that, and any item of another type makes the cast in WriteLogEntry's loop
        /// throw.
        /// </summary>
        public ArrayList Loggers;

        private ArrayList pvLogEntries;

        public cLoggingSystem() : base()
        {
            pmRegisterStatusChange(eServerSubsystemStatus.Uninitialized);
        }

        public IServerApp ParentServer
        {
            get { return pvHost; }
        }

        /// <summary>
        /// Stores the entry without writing it anywhere. The three checks drop it before
        /// initialization completes or once disposal starts; any other status keeps it.
        /// </summary>
        public void AddLogEntry(ILogEntry vLE)
        {
            if (pvStatus == eServerSubsystemStatus.Uninitialized || pvStatus == eServerSubsystemStatus.Initializing)
                return;

            if (pvStatus == eServerSubsystemStatus.Disposing)
                return;

            if (pvStatus == eServerSubsystemStatus.Disposed)
                return;

            pvLogEntries.Add(vLE);
        }

        public void WriteLogEntry(ILogEntry vLE)
        {
            string outStr;
            DateTime dt;

            // pmRegisterStatusChange stores a status before logging it. When this is the host's
            // logging system, its own blank line and INITIALIZING... line are therefore dropped
            // here, while its INITIALIZED. line gets through.
            if (pvStatus == eServerSubsystemStatus.Uninitialized || pvStatus == eServerSubsystemStatus.Initializing)
                return;

            if (pvStatus == eServerSubsystemStatus.Disposing)
                return;

            if (pvStatus == eServerSubsystemStatus.Disposed)
                return;

            pvLogEntries.Add(vLE);

            dt = vLE.OccurenceMoment;
            // Formatting goes by exact runtime type, so a subclass of these entry types falls to
            // the last branch. For example, a SystemLogEntry "Ready" gives "[<short date> <short
            // time>] [APP] \tReady", using the current culture's formats.
            if (vLE.GetType() == typeof(SystemLogEntry))
            {
                outStr = "";
                outStr = outStr + "[" + dt.ToShortDateString() + " " + dt.ToShortTimeString() + "]";
                outStr = outStr + " [APP] \t";
                outStr = outStr + vLE.EntryText;
            }
            else if (vLE.GetType() == typeof(SubsystemLogEntry))
            {
                SubsystemLogEntry sle = (SubsystemLogEntry)vLE;
                outStr = "";
                outStr = outStr + "[" + dt.ToShortDateString() + " " + dt.ToShortTimeString() + "]";
                outStr = outStr + " [" + sle.SourceSubsystem.Subsystem.ShortName + "] \t";
                outStr = outStr + vLE.EntryText;
            }
            else if (vLE.GetType() == typeof(cTextLineEntry))
                outStr = vLE.EntryText;
            else
            {
                outStr = "";
                outStr = outStr + "[" + dt.ToShortDateString() + " " + dt.ToShortTimeString() + "]";
                outStr = outStr + " ";
                outStr = outStr + vLE.EntryText;
            }


            // Every logger gets the same line in list order; an exception from one stops the loop
            // before the rest.
            foreach (IPlainTextLogger l in Loggers)
                l.WriteLine(outStr);
        }

        /// <summary>
        /// A copy of the stored entries as an array, in the order they were added.
        /// </summary>
        public ILogEntry[] AllLogEntries
        {
            get { return (ILogEntry[])pvLogEntries.ToArray(typeof(ILogEntry)); }
        }

        public static cSubsystemReference GenerateStaticReference()
        {
            return new cSubsystemReference("LoggingSystem", cSubsystemSource.FromHardCoding("LoggingSystem", typeof(cLoggingSystem)));
        }

        protected override cSubsystemReference pmCreateReference()
        {
            return new cSubsystemReference(this, cSubsystemSource.FromHardCoding(pmGetName()));
        }

        /// <summary>
        /// Empty, so initializing or starting this subsystem pulls in no other subsystem.
        /// </summary>
        protected override cSubsystemReference[] ppSubsystemDependencies
        {
            get 
            {
                ArrayList outCollection = new ArrayList();
                return (cSubsystemReference[])outCollection.ToArray(typeof(cSubsystemReference));
            }
        }

        protected override string ppShortName
        {
            get { return "LOGGING";}
        }

        /// <summary>
        /// Only reports the status changes; stored entries and loggers are left in place.
        /// </summary>
        protected override void pmDispose()
        {
            pmRegisterStatusChange(eServerSubsystemStatus.Disposing);
            pmRegisterStatusChange(eServerSubsystemStatus.Disposed);
        }

        protected override void pmInitialize()
        {
            pmRegisterStatusChange(eServerSubsystemStatus.Initializing);

            Loggers = new ArrayList();
            pvLogEntries = new ArrayList();

            pmRegisterStatusChange(eServerSubsystemStatus.Initialized);
        }

        protected override void pmStart()
        {
            pmRegisterStatusChange(eServerSubsystemStatus.Starting);

            pmRegisterStatusChange(eServerSubsystemStatus.Running);
        }

        protected override void pmStop()
        {
            pmRegisterStatusChange(eServerSubsystemStatus.Stopping);

            pmRegisterStatusChange(eServerSubsystemStatus.Stopped);
        }

        protected override void pmPulse(DateTime PulseTime, TimeSpan ElapsedTime)
        {
            // do nothing
        }

        protected override string pmGetName()
        {
            return "LoggingSystem";
        }
    }
}
