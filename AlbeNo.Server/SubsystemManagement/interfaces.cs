using System;

namespace AlbeNo.Server.SubsystemManagement
{
	/// <summary>
	/// Delegate used for the OnStatusChange event of the IServerSubsystem interface  
	/// </summary>
	public delegate void ServerSubsystemStatusChangeHandler ( IServerSubsystem vServerApp, eServerSubsystemStatus vOldStatus, eServerSubsystemStatus vCurrentStatus );

	/// <summary>
	/// Different statuses which the Server Subsystem can have during its lifespan
	/// </summary>
	public enum eServerSubsystemStatus
	{
		/// <summary>
		/// This is the state at which the Server Subsystem is before being initialized

		/// <para> Once a Server Subsystem is "Initialized," certain properties can no longer be changed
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
		/// This is the state at which the Server Subsystem is after being initialized

		/// <para> Once a Server Subsystem is "Initialized," certain properties can no longer be changed
		/// until the instance has been disposed and a new one instated.</para>
		/// </summary>
		/// <returns>"Initialized"</returns>
		Initialized,

		/// <summary>
		/// This state denotes that the Server Subsystem has been stopped, but has not been disposed.

		/// <para> This state denotes that the Server Subsystem is in pre-execution mode.</para>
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
		/// This state denotes that the Server Subsystem has been "Started," and is in execution.

		/// <para> This state denotes that the Server Subsystem is in execution mode.</para>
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
		/// This state denotes that the Server Subsystem has been stopped, but has not been disposed.

		/// <para> This state denotes that the Server Subsystem has a resumable execution scope.
		/// The resumption of the Server Subsystem will more than likely be semantically different,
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
		/// This state denotes that the Server Subsystem has had its resources deallocated, and that
		/// its properties have been returned to their default states.

		/// <para> This state denotes that the Server Subsystem instance should never be used again, and
		/// is awaiting collection by the garbage collector.</para>
		/// </summary>
		/// <returns>"Disposed"</returns>
		Disposed
	}

	/// <summary>
	/// The delegate used to repesent the Pulse method
	/// </summary>
	/// <param name="PulseTime">The time at which the Pulse method was last called</param>
	/// <param name="ElapsedTime">The amount of time which has elapsed since the last call of the Pulse method</param>
	public delegate void ProcessPulse( DateTime PulseTime, TimeSpan ElapsedTime );

	/// <summary>
	/// The base interface for a Server Subsystem
	/// </summary>
	public interface IServerSubsystem
	{
		/// <summary>
		/// The name of the Server Subsystem
		/// </summary>
		string Name { get; }

		/// <summary>
		/// The short form of the name of the Server Subsystem
		/// </summary>
		string ShortName { get; }

		/// <summary>
		/// Initializes an instance of the Server Subsystem
		/// </summary>
		/// <param name="vHost">The Server Application to be utilized by the Subsystem</param>
		void Initialize( IServerApp vHost );

		/// <summary>
		/// Destroys the instance of the Server Subsystem, deallocating its memory and clearing its contents
		/// </summary>
		void Dispose();

		/// <summary>
		/// Starts the execution of the Server Subsystem instance
		/// </summary>
		void Start();

		/// <summary>
		/// Stops the execution of the Server Subsystem instance
		/// </summary>
		void Stop();

		/// <summary>
		/// The method which performs the tasks of the Server Subsystem
		/// </summary>
		/// <param name="PulseTime">The time at which the Pulse method was last called</param>
		/// <param name="ElapsedTime">The amount of time which has elapsed since the last call of the Pulse method</param>
		void Pulse( DateTime PulseTime, TimeSpan ElapsedTime );

		/// <summary>
		/// The current status of the Server Subsystem instance
		/// </summary>
		eServerSubsystemStatus Status { get; }

		/// <summary>
		/// Generates a cSubsystemReference object representing the Server Subsystem instance
		/// </summary>
		/// <returns></returns>
		cSubsystemReference CreateReference();

		/// <summary>
		/// The array of Server Subsystem instances which need to be loaded and initialized before the initialization of the instance
		/// </summary>
		cSubsystemReference[] SubsystemDependencies { get; }

		/// <summary>
		/// Whether or not the Server Subsystem instance has a Server Subsystem instance dependency
		/// </summary>
		/// <param name="vPossibleDependency">The possible Server Subsystem instance dependency</param>
		/// <returns></returns>
		bool HasDependency( cSubsystemReference vPossibleDependency );

		/// <summary>
		/// The array of Server Subsystem instances which need to be initialized after the initialization of the instance
		/// </summary>
		cSubsystemReference[] SubsystemDependents { get; }

		/// <summary>
		/// Whether or not the Server Subsystem instance has a Server Subsystem instance dependant
		/// </summary>
		/// <param name="vPossibleDependent">The possible Server Subsystem instance dependent</param>
		/// <returns></returns>
		bool HasDependent( cSubsystemReference vPossibleDependent );
		
		/// <summary>
		/// Handlers receive the subsystem together with its old and new status.
		/// </summary>
		event ServerSubsystemStatusChangeHandler OnStatusChange;
	}
}
