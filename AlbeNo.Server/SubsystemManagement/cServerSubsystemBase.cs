/*
 * Drives a server subsystem through its lifecycle: Initialize, Start, Stop and Dispose move a
 * status through fixed steps, handle related subsystems first, and call the abstract pm hooks a
 * subclass supplies. Dependencies are initialized and started ahead of this subsystem, while
 * dependents are stopped and disposed ahead of it. Every status change passes through
 * pmRegisterStatusChange, which logs most states through the host's logging system and then raises
 * the status-change event. Initialize must succeed before anything else, because it stores the
 * host; until then Start, Stop, Pulse and Dispose return early.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using AlbeNo.Server.Logging.LogEntryTypes;

namespace AlbeNo.Server.SubsystemManagement
{
    /// <summary>
    /// Summary description for cServerSubsystemBase.
    /// </summary>
    public abstract class cServerSubsystemBase : IServerSubsystem
    {
        /// <summary>
        /// Set only after pmInitialize returns without throwing; every lifecycle method checks it.
        /// </summary>
        private bool pvIsInitialized;

        protected bool pvKillNow;
        protected bool pvIsAlive;
        protected string pvWorkingPath;
        protected eServerSubsystemStatus pvStatus;
        /// <summary>
        /// Null until Initialize stores it; both status logging and reading dependencies go through
        /// it.
        /// </summary>
        protected IServerApp pvHost;
        /// <summary>
        /// The reference that CreateReference hands out, rebuilt when its name no longer matches
        /// pmGetName.
        /// </summary>
        private cSubsystemReference pvCachedReference;
        protected abstract void pmInitialize();
        protected abstract void pmPulse(DateTime PulseTime, TimeSpan ElapsedTime);
        protected abstract void pmStart();
        protected abstract cSubsystemReference pmCreateReference();
        protected abstract void pmStop();
        protected abstract string pmGetName();
        protected abstract string ppShortName { get;}
        protected abstract cSubsystemReference[] ppSubsystemDependencies { get;}
        protected abstract void pmDispose();

        /// <summary>
        /// Backing event for both peOnStatusChange and IServerSubsystem.OnStatusChange, so a
        /// handler added either way is raised on every change.
        /// </summary>
        private event ServerSubsystemStatusChangeHandler ServerSubsystemStatusChanged;
        protected event ServerSubsystemStatusChangeHandler peOnStatusChange
        {
            // Synchronized locks on this instance; the interface's accessors below take no lock.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { ServerSubsystemStatusChanged += value; }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { ServerSubsystemStatusChanged -= value; }
        }

        public cServerSubsystemBase()
        {
            pvIsInitialized = false;
            // Runs before any host exists. The Uninitialized case writes no log entry, so pvHost
            // is not touched, and no handler can be attached yet.
            this.pmRegisterStatusChange(eServerSubsystemStatus.Uninitialized);
        }

        /// <summary>
        /// Names are compared after Trim and ToLower, so a cached "LoggingSystem" still matches "
        /// loggingsystem " and is reused.
        /// </summary>
        public cSubsystemReference CreateReference()
        {
            // If the cached reference is null, or refers to a different subsystem (if the names of the subsystems do not match)
            if (pvCachedReference == null || (pvCachedReference.Name.Trim().ToLower() != pmGetName().Trim().ToLower()))
                pvCachedReference = pmCreateReference();
            return pvCachedReference;
        }

        protected bool ppIsInitialized
        {
            get { return pvIsInitialized; }
        }

        /// <summary>
        /// Does nothing when the status is unchanged. Otherwise it stores the new status before
        /// logging, so the logging system's own checks already see it. Initializing, Starting and
        /// Stopping are preceded by a blank text line as a separator, while Uninitialized,
        /// Disposing and Disposed are not logged.
        /// </summary>
        protected void pmRegisterStatusChange(eServerSubsystemStatus nv)
        {
            eServerSubsystemStatus old = pvStatus;
            if (pvStatus != nv)
            {
                pvStatus = nv;
                switch (pvStatus)
                {
                    case eServerSubsystemStatus.Disposed:
                        break;
                    case eServerSubsystemStatus.Disposing:
                        break;
                    case eServerSubsystemStatus.Initialized:
                        pvHost.LoggingSystem.WriteLogEntry(new SubsystemLogEntry("INITIALIZED.", System.DateTime.Now, this, MethodInfo.GetCurrentMethod(), CreateReference(), ELogEntryType.StatusUpdate));
                        break;
                    case eServerSubsystemStatus.Initializing:
                        pvHost.LoggingSystem.WriteLogEntry(new cTextLineEntry(""));
                        pvHost.LoggingSystem.WriteLogEntry(new SubsystemLogEntry("INITIALIZING...", System.DateTime.Now, this, MethodInfo.GetCurrentMethod(), CreateReference(), ELogEntryType.StatusUpdate));
                        break;
                    case eServerSubsystemStatus.Paused:
                        pvHost.LoggingSystem.WriteLogEntry(new SubsystemLogEntry("PAUSED.", System.DateTime.Now, this, MethodInfo.GetCurrentMethod(), CreateReference(), ELogEntryType.StatusUpdate));
                        break;
                    case eServerSubsystemStatus.Running:
                        pvHost.LoggingSystem.WriteLogEntry(new SubsystemLogEntry("RUNNING.", System.DateTime.Now, this, MethodInfo.GetCurrentMethod(), CreateReference(), ELogEntryType.StatusUpdate));
                        break;
                    case eServerSubsystemStatus.Starting:
                        pvHost.LoggingSystem.WriteLogEntry(new cTextLineEntry(""));
                        pvHost.LoggingSystem.WriteLogEntry(new SubsystemLogEntry("STARTING...", System.DateTime.Now, this, MethodInfo.GetCurrentMethod(), CreateReference(), ELogEntryType.StatusUpdate));
                        break;
                    case eServerSubsystemStatus.Stopped:
                        pvHost.LoggingSystem.WriteLogEntry(new SubsystemLogEntry("STOPPED.", System.DateTime.Now, this, MethodInfo.GetCurrentMethod(), CreateReference(), ELogEntryType.StatusUpdate));
                        break;
                    case eServerSubsystemStatus.Stopping:
                        pvHost.LoggingSystem.WriteLogEntry(new cTextLineEntry(""));
                        pvHost.LoggingSystem.WriteLogEntry(new SubsystemLogEntry("STOPPING...", System.DateTime.Now, this, MethodInfo.GetCurrentMethod(), CreateReference(), ELogEntryType.StatusUpdate));
                        break;
                    case eServerSubsystemStatus.Uninitialized:
                        break;
                }
                // Raised after logging, with the old and new status; a handler that throws escapes
                // from the lifecycle call with pvStatus already changed.
                if (ServerSubsystemStatusChanged != null)
                    ServerSubsystemStatusChanged(this, old, nv);
            }
        }

        /// <summary>
        /// Scans every loaded subsystem and keeps those that list this one as a dependency, in the
        /// order LoadedSubsystems returns them.
        /// </summary>
        cSubsystemReference[] IServerSubsystem.SubsystemDependents
        {
            get
            {
                ArrayList outCollection=new ArrayList();
                cSubsystemReference[] loaded = pvHost.SubsystemManager.LoadedSubsystems;

                for (int ssCtr=0;ssCtr<loaded.GetLength(0);ssCtr++)
                    if (loaded[ssCtr].Subsystem.HasDependency(CreateReference()))
                        outCollection.Add( loaded[ssCtr] );

                return (cSubsystemReference[])outCollection.ToArray(typeof(cSubsystemReference));
            }
        }

        /// <summary>
        /// Checks the given reference's subsystem first, then the subsystem the manager returns
        /// under the same name.
        /// </summary>
        bool IServerSubsystem.HasDependent(cSubsystemReference vPossibleDependent)
        {
            cSubsystemManager ssm;
            ssm = pvHost.SubsystemManager;
            if (vPossibleDependent.Subsystem.HasDependency(CreateReference()))
                return true;
            else if (ssm.GetSubsystem(vPossibleDependent.Name).Subsystem.HasDependency(CreateReference()))
                return true;
            else
                return false;
        }

        string IServerSubsystem.Name
        {
            get { return pmGetName(); }
        }

        void IServerSubsystem.Initialize(IServerApp vHost)
        {
            if (this.pvIsInitialized) return;
            if (pvStatus == eServerSubsystemStatus.Initialized || pvStatus == eServerSubsystemStatus.Initializing) return;

            // The host is stored before SubsystemDependencies is read, because that property calls
            // pvHost.SubsystemManager.
            pvHost = vHost;
            // Dependencies are initialized before this subsystem enters Initializing, so they have
            // been through InitializeSubsystems before pmInitialize runs.
            pvHost.SubsystemManager.InitializeSubsystems(((IServerSubsystem)this).SubsystemDependencies);

            pmRegisterStatusChange(eServerSubsystemStatus.Initializing);
            try { pmInitialize(); }
            catch { pmRegisterStatusChange(eServerSubsystemStatus.Uninitialized); throw; }
            // The flag is set only after pmInitialize returns; if it throws, the subsystem goes back
            // to Uninitialized, so Initialize can be tried again, and the other lifecycle calls
            // return early.
            pvIsInitialized = true;
            pmRegisterStatusChange(eServerSubsystemStatus.Initialized);
        }

        /// <summary>
        /// A Running subsystem is stopped first, which also stops its dependents; one that is
        /// Initialized, Paused or Stopped skips that step. Dependents are then disposed before this
        /// one, and pmDispose runs between the Disposing and Disposed changes.
        /// </summary>
        void IServerSubsystem.Dispose()
        {
            if (!pvIsInitialized) return;
            if (pvStatus == eServerSubsystemStatus.Disposing || pvStatus == eServerSubsystemStatus.Disposed) return;

            if (pvStatus == eServerSubsystemStatus.Running)
                ((IServerSubsystem)this).Stop();

            cSubsystemManager.DisposeSubsystems(((IServerSubsystem)this).SubsystemDependents);

            this.pmRegisterStatusChange(eServerSubsystemStatus.Disposing);
            this.pmDispose();
            pmRegisterStatusChange(eServerSubsystemStatus.Disposed);
        }

        /// <summary>
        /// Unlike Start and Stop, this reaches pmPulse in every status but Disposing and Disposed,
        /// including Initialized and Stopped, so a subclass that must idle while stopped has to
        /// check pvStatus itself.
        /// </summary>
        void IServerSubsystem.Pulse(DateTime PulseTime, TimeSpan ElapsedTime)
        {
            if (!pvIsInitialized) return;
            if (pvStatus == eServerSubsystemStatus.Disposed || pvStatus == eServerSubsystemStatus.Disposing) throw new NotSupportedException("Cannot PULSE the \"" + pmGetName() + "\" subsystem when it is DISPOSED or DISPOSING!");

            pmPulse(PulseTime, ElapsedTime);
        }

        void IServerSubsystem.Start()
        {
            if (!pvIsInitialized) return;
            if (pvStatus == eServerSubsystemStatus.Disposed || pvStatus == eServerSubsystemStatus.Disposing) throw new NotSupportedException("Cannot START the \"" + pmGetName() + "\" subsystem when it is DISPOSED or DISPOSING!");
            // Repeated Start calls while Running or Starting return without doing anything.
            if (pvStatus == eServerSubsystemStatus.Running || pvStatus == eServerSubsystemStatus.Starting) return;

            // Dependencies are started before this subsystem enters Starting.
            cSubsystemManager.StartSubsystems(((IServerSubsystem)this).SubsystemDependencies);

            this.pmRegisterStatusChange(eServerSubsystemStatus.Starting);
            // If pmStart throws, status stays Starting, and the check above then makes later Start
            // calls return at once.
            this.pmStart();
            this.pmRegisterStatusChange(eServerSubsystemStatus.Running);
        }

        void IServerSubsystem.Stop()
        {
            if (!pvIsInitialized) return;
            if (pvStatus == eServerSubsystemStatus.Disposed || pvStatus == eServerSubsystemStatus.Disposing) throw new NotSupportedException("Cannot STOP the \"" + pmGetName() + "\" subsystem when it is already DISPOSED or DISPOSING!");
            // Any other status, such as Initialized, Starting, Running or Paused, goes through the
            // full stop.
            if (pvStatus == eServerSubsystemStatus.Stopping || pvStatus == eServerSubsystemStatus.Stopped) return;

            // Dependents are stopped before this subsystem so nothing keeps running on top of a
            // stopped dependency; one already disposed with an unloaded dependency has nothing
            // left to stop.
            cSubsystemManager.StopSubsystems(cSubsystemManager.SubsystemsWithoutStatus(((IServerSubsystem)this).SubsystemDependents, eServerSubsystemStatus.Disposed));

            pmRegisterStatusChange(eServerSubsystemStatus.Stopping);
            // As with pmStart, if pmStop throws, status stays Stopping and later Stop calls return
            // early.
            this.pmStop();
            pmRegisterStatusChange(eServerSubsystemStatus.Stopped);
        }

        /// <summary>
        /// Linear scan using IsReferenceTo; an empty dependency list, such as cLoggingSystem's,
        /// always gives false.
        /// </summary>
        bool IServerSubsystem.HasDependency(cSubsystemReference vPossibleDependency)
        {
            cSubsystemReference[] dep = ppSubsystemDependencies;
            for (int i = 0; i < dep.GetLength(0); i++)
                if (dep[i].IsReferenceTo(vPossibleDependency))
                    return true;
            return false;
        }

        cSubsystemReference[] IServerSubsystem.SubsystemDependencies
        {
            // Rebuilt through the manager's UpdateSubsystemReferences on every read, so it needs
            // pvHost and works only after Initialize has stored it.
            get { return pvHost.SubsystemManager.UpdateSubsystemReferences(ppSubsystemDependencies); }
        }

        eServerSubsystemStatus IServerSubsystem.Status
        {
            get { return pvStatus; }
        }

        string IServerSubsystem.ShortName
        {
            get { return ppShortName;}
        }

        event ServerSubsystemStatusChangeHandler IServerSubsystem.OnStatusChange
        {
            add { ServerSubsystemStatusChanged += value; }
            remove { ServerSubsystemStatusChanged -= value; }
        }
    }
}
