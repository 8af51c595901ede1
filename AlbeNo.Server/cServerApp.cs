using System;
using System.IO;
using System.Threading;
using System.Reflection;
using System.Windows.Forms;

using AlbeNo.Core.Dynamics.Scripting;

using AlbeNo.Server.SubsystemManagement;
using AlbeNo.Server.Logging;
using AlbeNo.Server.Logging.LogEntryTypes;
using AlbeNo.Server.Network;
using AlbeNo.Server.Network.TelnetClient;
using AlbeNo.Server.Player;

namespace AlbeNo.Server
{
	/// <summary>
	/// Delegate used for the OnStatusChange event of the cServerApp class
	/// </summary>
	public delegate void AppStatusChangeHandler ( IServerApp vServerApp, eServerAppStatus vOldStatus, eServerAppStatus vCurrentStatus );

	/// <summary>
	/// Different statuses which the Server Application can have during its lifespan
	/// </summary>
	public enum eServerAppStatus
	{
		/// <summary>
		/// This is the state at which the Server Application is before being initialized

		/// <para> Once a Server Application is "Initialized," certain properties can no longer be changed
		/// until the instance has been disposed and a new one instated.</para>
		/// </summary>
		/// <returns>"Uninitialized"</returns>
		Uninitialized,

		/// <summary>
		/// This state is a temporary transition state

		/// <para> This state should not exist for any extended period of time, and the state machine
		/// should transition from "Initializing" to "Initialized" automatically.</para>
		/// </summary>
		/// <returns>"Initializing"</returns>
		Initializing,

		/// <summary>
		/// This is the state at which the Server Application is after being initialized

		/// <para> Once a Server Application is "Initialized," certain properties can no longer be changed
		/// until the instance has been disposed and a new one instated.</para>
		/// </summary>
		/// <returns>"Initialized"</returns>
		Initialized,

		/// <summary>
		/// This state denotes that the Server Application has been stopped, but has not been disposed.

		/// <para> This state denotes that the Server Application is in pre-execution mode.</para>
		/// </summary>
		/// <returns>"Stopped"</returns>
		Stopped,

		/// <summary>
		/// This state is a temporary transition state
		/// <para> This state should not exist for any extended period of time, and the state machine
		/// should transition from "Starting" to "Running" automatically.</para>
		/// </summary>
		/// <returns>"Starting"</returns>
		Starting,

		/// <summary>
		/// This state denotes that the Server Application has been "Started," and is in execution.

		/// <para> This state denotes that the Server Application is in execution mode.</para>
		/// </summary>
		/// <returns>"Running"</returns>
		Running,

		/// <summary>
		/// This state is a temporary transition state

		/// <para> This state should not exist for any extended period of time, and the state machine
		/// should transition from "Stopping" to "Stopped" automatically.</para>
		/// </summary>
		/// <returns>"Stopping"</returns>
		Stopping,

		/// <summary>
		/// This state denotes that the Server Application has been stopped, but has not been disposed.

		/// <para> This state denotes that the Server Application has a resumable execution scope.
		/// The resumption of the Server Application will more than likely be semantically different,
		/// however, than either its starting or restarting.</para>
		/// </summary>
		/// <returns></returns>
		Paused,

		/// <summary>
		/// This state is a temporary transition state

		/// When the instance is disposed, the object is <b>supposed</b> to set all its properties to
		/// their respective default states, deallocate all collections which have to be filled dynamically,
		/// and delete all subordinate instances made necessary during its execution.
		/// 
		/// <para> This state should not exist for any extended period of time, and the state machine
		/// should transition from "Disposing" to "Disposed" automatically.</para>
		/// </summary>
		/// <returns>"Disposing"</returns>
		Disposing,

		/// <summary>
		/// This state denotes that the Server Application has had its resources deallocated, and that
		/// its properties have been returned to their default states.

		/// <para> This state denotes that the Server Application instance should never be used again, and
		/// is awaiting collection by the garbage collector.</para>
		/// </summary>
		/// <returns>"Disposed"</returns>
		Disposed
	}

	/// <summary>
	/// The interface to implement in a threaded AlbeNo Server Application class.
	/// </summary>
	public interface IThreadedServerApp : IServerApp
	{
		/// <summary>
		/// Starts the execution of the Server Application instance
		/// </summary>
		void Start();

		/// <summary>
		/// Stops the execution of the Server Application instance
		/// </summary>
		void Stop();

		/// <summary>
		/// Suspends the execution of the Server Application instance until Start resumes it
		/// </summary>
		void Pause();
	}

	/// <summary>
	/// The interface to implement in an un-threaded AlbeNo Server Application class.
	/// </summary>
	public interface IUnthreadedServerApp : IServerApp
	{
		/// <summary>
		/// Runs the Server Application instance and does not return
		/// </summary>
		void Run();
	}
	
	/// <summary>
	/// The base interface for a AlbeNo Server Application
	/// </summary>
	public interface IServerApp
	{
		cNetworkSystem NetworkSystem { get; }

		cPlayerSystem PlayerSystem { get; }

		cLoggingSystem LoggingSystem { get; }

		cSubsystemManager SubsystemManager { get; }

		eServerAppStatus ServerStatus { get; }

		string ExecutionPath { get; }

		string WorkingPath { get; }

		void Initialize();

		void Initialize( string vWorkingPath );

		void Dispose();
		
		event AppStatusChangeHandler OnStatusChange;
	}

	/// <summary>
	/// The main AlbeNo Server Application class, and the executable code it dictates.
	/// </summary>
	public class cServerApp : IThreadedServerApp, IUnthreadedServerApp, IServerApp
	{
		#region Application Members
		private Thread pvMainThread;
		private bool pvKillNow;
		private bool pvIsAlive;

		private string pvWorkingPath;

		private eServerAppStatus pvServerStatus;

		private cSubsystemManager pvSubsystemManager;

		private event AppStatusChangeHandler peOnStatusChange;
		#endregion

		#region Class Constructors
		private void pmInitialize() { pmInitialize( "" ); }
		#endregion

		#region Logic Members
		/// <summary>
		/// The old status is captured before the overwrite so handlers receive both. The event
		/// fires even when the new status equals the old one.
		/// </summary>
		private void pmChangeAppStatusTo( eServerAppStatus nv )
		{
			eServerAppStatus temp = pvServerStatus;
			pvServerStatus = nv;
			if ( peOnStatusChange != null ) peOnStatusChange( this, temp, nv );
		}

		/// <summary>
		/// Order matters: the logging subsystem is loaded, initialized and started before anything
		/// else so that later steps can log. The remaining subsystems are loaded only in pmMain.
		/// The thread is created here but not started.
		/// </summary>
		private void pmInitialize( string vWorkingPath )
		{
			pmChangeAppStatusTo( eServerAppStatus.Initializing );

			pvWorkingPath = vWorkingPath;
			
			pvSubsystemManager = new cSubsystemManager();
			pvSubsystemManager.Initialize( this );

			// The name comes from the subsystem itself, so it has to match the key the
			// LoggingSystem property looks up.
			pvSubsystemManager.LoadSubsystem( cLoggingSystem.GenerateStaticReference().Name );

			( (IServerSubsystem)LoggingSystem ).Initialize( this );
			( (IServerSubsystem)LoggingSystem ).Start();

			pvMainThread = new Thread( new ThreadStart( pmMain ) );
			
			pvKillNow = false;
			pvIsAlive = false;

			pmChangeAppStatusTo( eServerAppStatus.Initialized );
		}
		
		/// <summary>
		/// Acts only from Initialized, Stopped or Paused; in every other status it only resets the
		/// flags.
		/// </summary>
		private void pmThreadStart()
		{
			pvKillNow = false;
			pvIsAlive = true;

			if ( pvServerStatus == eServerAppStatus.Initialized || pvServerStatus == eServerAppStatus.Stopped || pvServerStatus == eServerAppStatus.Paused )
			{
				// A .NET thread cannot be started twice, so a finished thread is replaced with a
				// new one.
				if ( pvMainThread == null || pvMainThread.ThreadState == ThreadState.Stopped )
				{
					pvMainThread = new Thread( new ThreadStart( pmMain ) );
				}

				// A suspended thread resumes inside its pulse loop, so the status goes straight to
				// Running without rerunning the boot steps.
				if ( pvMainThread.ThreadState == ThreadState.Suspended )
				{
					LoggingSystem.WriteLogEntry( new cTextLineEntry( "" ) );
					LoggingSystem.WriteLogEntry( new SystemLogEntry( "AlbeNo Server application thread RESUMING", DateTime.Now, this, MethodInfo.GetCurrentMethod(), ELogEntryType.StatusUpdate ) );
					LoggingSystem.WriteLogEntry( new cTextLineEntry( "" ) );
					pmChangeAppStatusTo( eServerAppStatus.Running );
					pvMainThread.Resume();
				}

				else if ( pvMainThread.ThreadState == ThreadState.Unstarted )
				{
					if ( LoggingSystem != null ) LoggingSystem.WriteLogEntry( new SystemLogEntry( "AlbeNo Server application thread STARTING", DateTime.Now, this, MethodInfo.GetCurrentMethod(), ELogEntryType.StatusUpdate ) );
					pmChangeAppStatusTo( eServerAppStatus.Starting );
					pvMainThread.Start();
				}

				else
				{
					LoggingSystem.WriteLogEntry( new SystemLogEntry( "AlbeNo Server application thread STARTING...", DateTime.Now, this, MethodInfo.GetCurrentMethod(), ELogEntryType.StatusUpdate ) );
					pmChangeAppStatusTo( eServerAppStatus.Starting );
					pvMainThread.Start();
				}
			}		
		}
		/// <summary>
		/// Signals pmMain through pvKillNow, then pumps Windows Forms messages until pmMain clears
		/// pvIsAlive. The caller blocks until the subsystems have been stopped and unloaded.
		/// </summary>
		private void pmThreadStop()
		{
			// A paused thread has to run again to see the flag and shut down; its ThreadState may
			// still read SuspendRequested, so the status tells.
			bool paused = pvServerStatus == eServerAppStatus.Paused;
			pmChangeAppStatusTo( eServerAppStatus.Stopping );

			LoggingSystem.WriteLogEntry( new SystemLogEntry( "Attempting to kill AlbeNo Server application thread...", DateTime.Now, this, MethodInfo.GetCurrentMethod(), ELogEntryType.StatusUpdate ) );
			pvKillNow = true;
			if ( paused ) pvMainThread.Resume();

			do { Application.DoEvents(); }
			while ( pvIsAlive );
			// pmMain has cleared the flag but its thread may still be ending; a Start right after
			// needs it ended, to make a new one.
			if ( pvMainThread.IsAlive ) pvMainThread.Join();

			pvKillNow = false;

			pmChangeAppStatusTo( eServerAppStatus.Stopped );
		}
		/// <summary>
		/// Suspends the main thread between or inside pulses, so no subsystem is pulsed until
		/// pmThreadStart resumes it.
		/// </summary>
		private void pmThreadPause()
		{
			LoggingSystem.WriteLogEntry( new cTextLineEntry( "" ) );
			LoggingSystem.WriteLogEntry( new SystemLogEntry( "AlbeNo Server application thread PAUSING", DateTime.Now, this, MethodInfo.GetCurrentMethod(), ELogEntryType.StatusUpdate ) );
			LoggingSystem.WriteLogEntry( new cTextLineEntry( "" ) );
			pmChangeAppStatusTo( eServerAppStatus.Paused );
			pvMainThread.Suspend();
		}
		private void pmUnthreadedRun() { pmMain(); }
		/// <summary>
		/// Runs on the worker thread for Start and on the caller's thread for Run; in both cases it
		/// returns only after pvKillNow is set.
		/// </summary>
		private void pmMain()
		{
			pmChangeAppStatusTo( eServerAppStatus.Starting );

			pvKillNow = false;
			pvIsAlive = true;

			AssemblyName application, server, core;

			string vers_appl = "", vers_serv = "", vers_core = "";

			// Three different identities: the core library, the server library, and the entry
			// assembly.
			core = AlbeNo.Core.AssInfo.ThisAssembly.GetName();
			server = AssInfo.ThisAssembly.GetName();
			application = Assembly.GetEntryAssembly().GetName();

			vers_appl = application.Name + " \t\t" + application.Version.ToString( 4 );
			vers_serv = server.Name + " \t\t\t" + server.Version.ToString( 4 );
			vers_core = core.Name + " \t\t\t\t" + core.Version.ToString( 4 );

			( (IServerSubsystem)LoggingSystem ).Start();

			string serverAsciiLogo = "";
			serverAsciiLogo += "\n";
			serverAsciiLogo += "                                                                        \n";
			serverAsciiLogo += "                             +-------------------+\n";
			serverAsciiLogo += "                             | C l e x u s M U D |\n";
			serverAsciiLogo += "                             +-------------------+\n";
			serverAsciiLogo += "                                                                        \n";
			serverAsciiLogo += "                                                                        \n";
			serverAsciiLogo += "\t" + vers_appl + "\n";
			serverAsciiLogo += "\t" + vers_serv + "\n";
			serverAsciiLogo += "\t" + vers_core + "\n";
			serverAsciiLogo += "\n";
			
			( (IServerSubsystem)LoggingSystem ).Start();
			LoggingSystem.WriteLogEntry( new cTextLineEntry( serverAsciiLogo ) );


			LoggingSystem.WriteLogEntry( new SystemLogEntry( "AlbeNo Server now BOOTING...", DateTime.Now, this, MethodInfo.GetCurrentMethod(), ELogEntryType.StatusUpdate ) );

			// Boot order: load what is not yet loaded, initialize those still Uninitialized, then
			// start those now Initialized. Each step selects by status, so subsystems already past
			// a stage are skipped.
			cSubsystemManager.LoadSubsystems( pvSubsystemManager.NonloadedSubsystems );
			pvSubsystemManager.InitializeSubsystems( cSubsystemManager.SubsystemsWithStatus( pvSubsystemManager.LoadedSubsystems, eServerSubsystemStatus.Uninitialized ) );
			cSubsystemManager.StartSubsystems( cSubsystemManager.SubsystemsWithStatus( pvSubsystemManager.LoadedSubsystems, eServerSubsystemStatus.Initialized ) );

			LoggingSystem.WriteLogEntry( new cTextLineEntry( "" ) );
			LoggingSystem.WriteLogEntry( new SystemLogEntry( "AlbeNo Server SUCCESSFULLY BOOTED.", DateTime.Now, this, MethodInfo.GetCurrentMethod(), ELogEntryType.StatusUpdate ) );
			LoggingSystem.WriteLogEntry( new cTextLineEntry( "" ) );

			pmChangeAppStatusTo( eServerAppStatus.Running );

			// Each pulse receives the time since the previous one. For example, pulses at
			// 12:00:00.000 and 12:00:00.016 pass 16 ms; the first pulse gets about zero.
			DateTime curr_time = DateTime.Now;
			DateTime last_time = DateTime.Now;
			TimeSpan elapsed_time = TimeSpan.Zero;

			// There is no wait between pulses, so the pulse rate depends only on how long the
			// pulses take.
			do
			{
				last_time = curr_time;
				curr_time = DateTime.Now;

				elapsed_time = curr_time.Subtract( last_time );

				cSubsystemManager.PulseSubsystems( cSubsystemManager.SubsystemsWithStatus( pvSubsystemManager.LoadedSubsystems, eServerSubsystemStatus.Running ), curr_time, elapsed_time );
			}
			while ( !pvKillNow );

			// Shutdown mirrors boot: running subsystems are stopped first, then every loaded
			// subsystem is unloaded but the logging system, which pmInitialize loaded, so that a
			// later Start boots again with the same loggers.
			pmChangeAppStatusTo( eServerAppStatus.Stopping );

			LoggingSystem.WriteLogEntry( new cTextLineEntry( "" ) );
			LoggingSystem.WriteLogEntry( new SystemLogEntry( "AlbeNo Server SHUTTING-DOWN...", DateTime.Now, this, MethodInfo.GetCurrentMethod(), ELogEntryType.StatusUpdate ) );
			LoggingSystem.WriteLogEntry( new cTextLineEntry( "" ) );

			cSubsystemManager.StopSubsystems( cSubsystemManager.SubsystemsWithStatus( pvSubsystemManager.LoadedSubsystems, eServerSubsystemStatus.Running ) );
			cSubsystemManager.UnloadSubsystems( Array.FindAll( pvSubsystemManager.LoadedSubsystems, SR => SR.Subsystem != LoggingSystem ) );

			pvKillNow = false;
			pmChangeAppStatusTo( eServerAppStatus.Stopped );

			// pmThreadStop waits on this flag, so it must be cleared only after the subsystems are
			// unloaded and the last status change has been handled.
			pvIsAlive = false;
		}
		#endregion

		#region Path Properties
		private string ppExecutionPath { get { return Assembly.GetExecutingAssembly().Location; } }
		private string ppWorkingPath
		{
			get
			{
				// Falls back to the executable location when the path is null, empty, or not an
				// existing file; File.Exists is false for directories.
				if ( pvWorkingPath == null || pvWorkingPath == "" || !File.Exists( pvWorkingPath ) ) return ppExecutionPath;
				else return pvWorkingPath;
			}
		}
		#endregion

		#region Constructors
		public cServerApp() { pmInitialize(); }
		public cServerApp( string vWorkingPath ) { pmInitialize( vWorkingPath ); }
		#endregion

		#region Regular Properties
		/// <summary>
		/// Subsystems are looked up by their Name values; these keys must match the names used in
		/// cSubsystemSource.
		/// </summary>
		public cNetworkSystem NetworkSystem { get { return (cNetworkSystem)pvSubsystemManager.GetLoadedSubsystem( "NetworkSystem" ); } }
		public cPlayerSystem PlayerSystem { get { return (cPlayerSystem)pvSubsystemManager.GetLoadedSubsystem( "PlayerSystem" ); } }
		public cLoggingSystem LoggingSystem { get { return (cLoggingSystem)pvSubsystemManager.GetLoadedSubsystem( "LoggingSystem" ); } }
		public cSubsystemManager SubsystemManager { get { return pvSubsystemManager; } }
		#endregion

		#region Interface Members
		void IServerApp.Dispose() { }

		cNetworkSystem IServerApp.NetworkSystem { get { return this.NetworkSystem; } }
		cPlayerSystem IServerApp.PlayerSystem { get { return this.PlayerSystem; } }
		cLoggingSystem IServerApp.LoggingSystem { get { return this.LoggingSystem; } }
		cSubsystemManager IServerApp.SubsystemManager { get { return this.SubsystemManager; } }

		eServerAppStatus IServerApp.ServerStatus { get { return pvServerStatus; } }

		string IServerApp.ExecutionPath { get { return this.ppExecutionPath; } }
		string IServerApp.WorkingPath { get { return this.pvWorkingPath; } }

		void IServerApp.Initialize() { pmInitialize(); }
		void IServerApp.Initialize( string v ) { pmInitialize( v ); }

		event AppStatusChangeHandler IServerApp.OnStatusChange
		{
			add { peOnStatusChange += value; }
			remove { peOnStatusChange -= value; }
		}

		/// <summary>
		/// Start is honoured only from Stopped, Initialized or Paused, Stop only while Running or
		/// Paused, and Pause only while Running; all other calls are ignored.
		/// </summary>
		void IThreadedServerApp.Start() { if ( pvServerStatus == eServerAppStatus.Stopped || pvServerStatus == eServerAppStatus.Initialized || pvServerStatus == eServerAppStatus.Paused ) pmThreadStart(); }
		void IThreadedServerApp.Stop() { if ( pvServerStatus == eServerAppStatus.Running || pvServerStatus == eServerAppStatus.Paused ) pmThreadStop(); }
		void IThreadedServerApp.Pause() { if ( pvServerStatus == eServerAppStatus.Running ) pmThreadPause(); }

		/// <summary>
		/// Blocks the caller for the whole life of the server.
		/// </summary>
		public void Run() { pmUnthreadedRun(); }
		#endregion

	}

}
