namespace AlbeNo.Server.Network.TelnetClient
{
	/// <summary>
	/// Callback method prototype for when a Telnet Client sends a response
	/// </summary>
	/// <param name="d">The descriptor instance storing the Telnet Client's information</param>
	public delegate void TCResponseHandler( cTCDescriptor d );

	/// <summary>
	/// Describes the output mode that Telnet Client descriptor instance is intended to render output in
	/// </summary>
	public enum TelnetDescriptorOutputMode
	{
		/// <summary>
		/// Individual descriptor instances should output ASCII text without embellishment
		/// </summary>
		ASCII,

		/// <summary>
		/// Individual descriptor instances should output ANSI color text sequences
		/// </summary>
		ANSI,

		/// <summary>
		/// Individual descriptor instances should output MXP text sequences
		/// </summary>
		MXP
	}

	/// <summary>
	/// Indicates the present state of the Telnet Client listener
	/// </summary>
	public enum TelnetClientListenerStatus
	{
		/// <summary>
		/// The listener will not listen for client connections
		/// </summary>
		Stopped,

		/// <summary>
		/// The listener will listen for client connections
		/// </summary>
		Started
	}
}
