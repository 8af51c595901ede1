using System;
using System.Reflection;

namespace AlbeNo.Server.Logging
{
	/// <summary>
	/// Minimal text sink; Write adds no line break, WriteLine ends the entry with one.
	/// </summary>
	public interface IPlainTextLogger
	{
		void Write( string vLogString ); //--> Writes just the Log string to the output
		void WriteLine( string vLogString ); //--> Writes Log string on its own line
	}
}
namespace AlbeNo.Server.Logging.LogEntryTypes
{
	/// <summary>
	/// Describes the kind of event a log entry records
	/// </summary>
	public enum ELogEntryType
	{
		/// <summary>
		/// The error kinds run from errors the code handled, through errors it survived, to fatal
		/// ones.
		/// </summary>
		HandledError,
		SurvivableError,
		FatalError,
		StatusUpdate,
		GenericNotification,
		GenericWarning,
		Special,
		DEBUG
	}

	/// <summary>
	/// The base interface for a log entry
	/// </summary>
	public interface ILogEntry
	{
		/// <summary>
		/// Each entry records where it came from, when it happened, its kind and its text.
		/// </summary>
		MethodBase SourceMethod { get; }
		object SourceObject { get; }
		DateTime OccurenceMoment { get; }
		ELogEntryType EntryType { get; }
		string EntryText { get; }
	}

	/// <summary>
	/// The interface for a log entry which records an exception
	/// </summary>
	public interface IErrorLogEntry : ILogEntry
	{
		/// <summary>
		/// WasExceptionHandled separates caught exceptions from ones that escaped.
		/// </summary>
		Exception InternalException { get; }
		bool WasExceptionHandled { get; }
	}
}
