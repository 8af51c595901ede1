using System;
using System.Reflection;
using System.Collections;
using AlbeNo.Server.Logging;
using AlbeNo.Server.Logging.LogEntryTypes;
using AlbeNo.Server.SubsystemManagement;
using AlbeNo.Server.Network.TelnetClient;
using AlbeNo.Core.MUD.Text;

namespace AlbeNo.Server.Network
{
	/// <summary>
	/// Summary description for cNetworkSystem.
	/// </summary>
	public class cNetworkSystem : cServerSubsystemBase
	{
		public cNetworkSystem()
		{
			pmRegisterStatusChange(
				eServerSubsystemStatus.Uninitialized);
		}

		public IServerApp ParentServer
		{
			get { return pvHost; }
		}


        public AlbeNo.Server.Network.TelnetClient.cTCListener MainTelnetListener;
		public ArrayList			ActiveDescriptors;	// what connections are active
		protected string pvShortName;


		// ACCEPTINTO NEW DESCRIPTORS
		public void AcceptNewDescriptors()
		{
			// if the subsystem isnt started, return
			if (!IsStarted) return;

			// a new connection must be waiting
			// NETWORK
			for (
				cTCDescriptor tcNewConnection = MainTelnetListener.AcceptConnection();
				tcNewConnection != null; // [stop when we can't add/accept new, empty, conns]
				tcNewConnection = MainTelnetListener.AcceptConnection())
			{
				ActiveDescriptors.Add(tcNewConnection);
			}
		}

		// PULSETELNETINPUT - now in cTCDescriptor
		public void PulseInput()
		{
			// if the subsystem isn't started, return
			if (!IsStarted) return;

			bool abClearCycle = false;

			// for each active player descriptor, pulse its input;
			foreach(cTCDescriptor tcPlayerDescriptor in ActiveDescriptors)
			{
				if (tcPlayerDescriptor.Connected)
					tcPlayerDescriptor.PulseInput();
				else
					abClearCycle = true;
			}

			if (abClearCycle) ClearDeadDescriptors();
		}

		// PULSEOUTPUT
		public void PulseOutput()
		{
			// if the subsystem isn't started, return
			if (!IsStarted) return;

			bool abClearCycle = false;

			// for each active player descriptor, pulse its output;
			foreach(cTCDescriptor tcPlayerDescriptor in ActiveDescriptors)
			{
				if (tcPlayerDescriptor.Connected)
					tcPlayerDescriptor.PulseOutput();
				else
					abClearCycle = true;
			}

			if (abClearCycle) ClearDeadDescriptors();
		}

		// WHEN DESCRIPTORS ARE CLOSED
		public void ClearDeadDescriptors()
		{
			// if the subsystem isn't started, return
			if (!IsStarted) return;

			int iAryIndex = 0;

			// walk the list backwards so removals don't disturb the index
			for(iAryIndex = ActiveDescriptors.Count - 1;
				iAryIndex >= 0;
				iAryIndex--)
			{
				cTCDescriptor tcPlayerDescriptor = 
					(cTCDescriptor) ActiveDescriptors[iAryIndex];

                if (!tcPlayerDescriptor.Connected)
                {
                    string svLogEntry = "";

                    svLogEntry = "CLOSE TELNET - " +
                        AlbeNo.Core.MUD.Text.Library.IPEndPointToString(tcPlayerDescriptor.LocalEndPoint) +
                        " from " +
                        AlbeNo.Core.MUD.Text.Library.IPEndPointToString(tcPlayerDescriptor.RemoteEndPoint) +
                        "";

                    ParentServer.LoggingSystem.WriteLogEntry(
                        new SubsystemLogEntry(
                        svLogEntry, 
                        DateTime.Now, 
                        this, MethodInfo.GetCurrentMethod(), 
                        CreateReference(), 
                        ELogEntryType.GenericNotification));

                    tcPlayerDescriptor.Socket.Close();
                    ActiveDescriptors.RemoveAt(iAryIndex);
                }
			}
		}


		public int TotalConnectionCount
		{
			get
			{
				ClearDeadDescriptors();
				return ActiveDescriptors.Count;
			}
		}

		public int TelnetConnectionCount
		{
			get
			{
				ClearDeadDescriptors();

				int iCount = 0;

				foreach(cTCDescriptor tcPlayerDescriptor in ActiveDescriptors)
				{
					if (tcPlayerDescriptor != null)
						iCount++;
				}
				return iCount;
			}
		}

		public bool IsStarted
		{
			get { return pvIsAlive; }
		}

		public static cSubsystemReference GenerateStaticReference()
		{
			return new cSubsystemReference("NetworkSystem",
					cSubsystemSource.FromHardCoding("NetworkSystem"));
		}



		#region "Subsystem Methods and Attributes"

		#region "cNetworkSystem: Method - CreateReference"
		//----------------------------------------------------
		// Method CreateReference ()
		//  - Create a reference to this subsystem instance
		//  - @return: A reference to this instance.
        protected override cSubsystemReference pmCreateReference()
        //----------------------------------------------------
        {
			return new cSubsystemReference(this, 
					cSubsystemSource.FromHardCoding(pmGetName()));
		}
		#endregion
	
		#region "cNetworkSystem: Method - Dispose"
		//----------------------------------------------------
		// Method Dispose ()
		//	 @pre: IsDisposed must be false;
		//	 @post: IsDisposed will be true;
        protected override void pmDispose()
        //----------------------------------------------------
        {
			pmRegisterStatusChange(
				eServerSubsystemStatus.Disposing);

			pmRegisterStatusChange(
				eServerSubsystemStatus.Disposed);
		}
		#endregion

		#region "cNetworkSystem: Method - pmGetName"
		//----------------------------------------------------
		// Method pmGetName ()
		//  - Returns the name of this subsystem
		//	@pre: None required.
        protected override string pmGetName()
        //----------------------------------------------------
        {
			return "NetworkSystem";
		}
		#endregion

		#region "cNetworkSystem: Method - Property - ppShortName"
		//----------------------------------------------------
		// PROPERTY ppShortName:
		//   RETURNS short name for log tags. type string.
		//	@preconditions: None required.
		//	@postconditions: None.
		protected override string ppShortName
		//----------------------------------------------------
		{
			get {return "NETWORK";}
		}
		#endregion

		#region "cNetworkSystem: Method - Initialize"
		//----------------------------------------------------
		// Method Initialize ()
		//  - Initializes cNetworkSystem, registers status changes, performs tasks.
		//	@post: Changes status to Initializing
		//	@post: (Various tasks are performed to initialize)
		//	@post: Changes status to Initialized
        protected override void pmInitialize()
        //----------------------------------------------------
        {
			pmRegisterStatusChange(
				eServerSubsystemStatus.Initializing);

			// NETWORK - Initialize
			ActiveDescriptors = new ArrayList();

			// NETWORK - Create the telnet listener
			MainTelnetListener = new cTCListener( 4000, ParentServer );

			pvIsAlive = false;

			pmRegisterStatusChange(
				eServerSubsystemStatus.Initialized);
		}
		#endregion

		#region "cNetworkSystem: Method - Start"
		//----------------------------------------------------
		// Method Start ()
		//  - Starts execution of cNetworkSystem
		//  - @pre: cNetworkSystem must not be started
		//	@post: cNetworkSystem is started
        protected override void pmStart()
        //----------------------------------------------------
        {
			if(pvIsAlive)
				return;	// Already started, Nothing to do.

			// -----------------------
			pmRegisterStatusChange(
				eServerSubsystemStatus.Starting);

			MainTelnetListener.Start();
			ActiveDescriptors.Clear();


			// --- pmRegisterStatusChange must be last...
			pvIsAlive = true;

			pmRegisterStatusChange(
				eServerSubsystemStatus.Running);
		}
		#endregion

		#region "cNetworkSystem : Method - Stop"
		//----------------------------------------------------
		// Method Stop ()
		//  - Stops execution of cNetworkSystem
		//  @pre: cNetworkSystem must be started
		//	@post: cNetworkSystem is stopped
        protected override void pmStop()
        //----------------------------------------------------
        {
			if(!pvIsAlive)
				return;	// Already stopped, Nothing to do.

			// -----------------------

			pmRegisterStatusChange(
				eServerSubsystemStatus.Stopping);

			MainTelnetListener.Stop();
			ActiveDescriptors.Clear();

			pvIsAlive = false;

			pmRegisterStatusChange(
				eServerSubsystemStatus.Stopped);
		}		
		#endregion

		#region "cNetworkSystem: Method - pmPulse"
		//----------------------------------------------------
		// Method pmPulse (DateTime, TimeSpan);
		//  - Process any periodic actions
		//	@pre: IsStarted must be true;
		//	@post: No changes.
        protected override void pmPulse(
            DateTime vPulseTime, TimeSpan vElapsedTime)
        //----------------------------------------------------
        {
			AcceptNewDescriptors();   // must go before PulseOutput
			PulseOutput();
			PulseInput();
			ClearDeadDescriptors();		// go through, clean up
		}	
		#endregion


		#region "cNetworkSystem: Prop - SubsystemDependencies"
		//----------------------------------------------------
		// PROPERTY ppSubsystemDependencies:
		//	RETURNS an array of cSubsystemReference containing subsystem
		//	related to the start-up and execution of cNetworkSystem.
		protected override cSubsystemReference[] ppSubsystemDependencies
		//----------------------------------------------------
		{
			get
			{
				ArrayList asDependencyList = 
					new ArrayList();

				asDependencyList.Add(cLoggingSystem.GenerateStaticReference());
				return (cSubsystemReference[])asDependencyList.ToArray(
					typeof(cSubsystemReference));
			}
		}
		#endregion

		#endregion
	}
}
