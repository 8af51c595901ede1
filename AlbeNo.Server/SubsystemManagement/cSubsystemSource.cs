using System;
using System.IO;
using System.Reflection;

using Library = AlbeNo.Core.MUD.Text.Library;

using AlbeNo.Core.Dynamics.Scripting;

using AlbeNo.Server.SubsystemManagement;
using AlbeNo.Server.Logging;
using AlbeNo.Server.Network;
using AlbeNo.Server.Player;

namespace AlbeNo.Server.SubsystemManagement
{
	/// <summary>
	/// Specifies the source of a Server Subsystem
	/// </summary>
	public enum eSubsystemSourceType
	{
		/// <summary>
		/// Specifies that the Subsystem is hard-coded into the Server
		/// </summary>
		Hardcoded,

		/// <summary>
		/// Specifies that the Subsystem is provided as a script file
		/// </summary>
		ScriptFile,

		/// <summary>
		/// Specifies that the Subsystem is provided as an assembly file
		/// </summary>
		AssemblyFile,

		/// <summary>
		/// Specifies that the source of the Subsystem is unknown
		/// </summary>
		Unknown
	}

	/// <summary>
	/// This class allows for a consistent API for Subsystem instantiators
	/// </summary>
	public sealed class cSubsystemSource
	{
		#region Construction

		/// <summary>
		/// Private so that instances come only from the From... factory methods, each of which
		/// fixes the source type.
		/// </summary>
		private cSubsystemSource()
		{

		}

		#endregion

		#region Properties

		/// <summary>
		/// Which fields are filled depends on this value: ScriptFile sets file, class and language;
		/// AssemblyFile sets file and class; Hardcoded sets the name and may set the host class;
		/// Unknown sets only the name.
		/// </summary>
		private eSubsystemSourceType pvSrcType;

		private string pvSubsystemName;
		private string pvSourceFile;
		private string pvClassName;
		/// <summary>
		/// Filled only when a ScriptFile source is generated, and replaced on every generation.
		/// </summary>
		private string pvScriptContent;
		private eScriptingLanguages pvScriptLanguage;

		/// <summary>
		/// Set only by the FromHardCoding overload that takes a Type.
		/// </summary>
		private Type pvHostClass;

		/// <summary>
		/// The name of the Subsystem (as it would be given as its Name property value)
		/// </summary>
		public string SubsystemName { get { return pvSubsystemName; } }

		#endregion

		#region Inquisitors

		/// <summary>
		/// Attempts to generate a cSubsystemSource instance from an incomplete definition
		/// </summary>
		/// <param name="vSubsystemName">The name of the Subsystem (as it would be given as its Name property value)</param>
		/// <returns>The generated cSubsystemSource instance</returns>
		public static cSubsystemSource FromUnknownSource( string vSubsystemName )
		{
			// Only the name is recorded, so GenerateSubsystemInstance always throws for the
			// result.
			cSubsystemSource ret;

			ret = new cSubsystemSource();
			ret.pvSrcType = eSubsystemSourceType.Unknown;
			ret.pvSubsystemName = vSubsystemName;

			return ret;
		}

		/// <summary>
		/// Attempts to generate a cSubsystemSource instance from a Script source
		/// </summary>
		/// <param name="vSubsystemName">The name of the Subsystem (as it would be given as its Name property value)</param>
		/// <param name="vScriptLanguage">The language the Subsystem's source is written in</param>
		/// <param name="vScriptFile">The script source file the Subsystem's source is located in</param>
		/// <param name="vClassName">The name of the class implementing the IServerSubsystem interface in the Subsystem's source</param>
		/// <returns>The generated cSubsystemSource instance</returns>
		public static cSubsystemSource FromScriptFile( string vSubsystemName, eScriptingLanguages vScriptLanguage, string vScriptFile, string vClassName )
		{
			cSubsystemSource ret;
			
			// The script file is not read or compiled here; that happens in
			// GenerateSubsystemInstance, once per call.
			ret = new cSubsystemSource();
			ret.pvSrcType = eSubsystemSourceType.ScriptFile;
			ret.pvSubsystemName = vSubsystemName;
			ret.pvSourceFile = vScriptFile;
			ret.pvClassName = vClassName;
			ret.pvScriptLanguage = vScriptLanguage;

			return ret;
		}

		/// <summary>
		/// Attempts to generate a cSubsystemSource instance from an Assembly source
		/// </summary>
		/// <param name="vSubsystemName">The name of the Subsystem (as it would be given as its Name property value)</param>
		/// <param name="vScriptLanguage">The language the Subsystem's source is written in</param>
		/// <param name="vAssemblyFile">The assembly source file the Subsystem's source is located in</param>
		/// <param name="vClassName">The name of the class implementing the IServerSubsystem interface in the Subsystem's source</param>
		/// <returns>The generated cSubsystemSource instance</returns>
		public static cSubsystemSource FromAssemblyFile( string vSubsystemName, eScriptingLanguages vScriptLanguage, string vAssemblyFile, string vClassName )
		{
			cSubsystemSource ret;
			
			// The language argument is not stored for assembly sources.
			ret = new cSubsystemSource();
			ret.pvSrcType = eSubsystemSourceType.AssemblyFile;
			ret.pvSubsystemName = vSubsystemName;
			ret.pvSourceFile = vAssemblyFile;
			ret.pvClassName = vClassName;

			return ret;
		}

		/// <summary>
		/// Attempts to generate a cSubsystemSource instance for which the source is hardcoded into the server
		/// </summary>
		/// <param name="vSubsystemName">The name of the Subsystem (as it would be given as its Name property value)</param>
		/// <param name="vHostClass">The class of the Subsystem</param>
		/// <returns>The generated cSubsystemSource instance</returns>
		public static cSubsystemSource FromHardCoding( string vSubsystemName, Type vHostClass )
		{
			cSubsystemSource ret;

			ret = new cSubsystemSource();
			ret.pvSrcType = eSubsystemSourceType.Hardcoded;
			ret.pvSubsystemName = vSubsystemName;
			ret.pvHostClass = vHostClass;

			// The fields are assigned before this check, but the throw means the caller never
			// receives an instance built from a non-class type. A null type makes this line throw
			// a NullReferenceException instead.
			if ( !vHostClass.IsClass )
				throw new Exception( "Unable to instanciate cSubsystemSource in cSubsystemSource::FromHardCoding()!\nThe host class specified is not a class, and needs to be!" );

			return ret;
		}

		/// <summary>
		/// Attempts to generate a cSubsystemSource instance for which the source is hardcoded into the server
		/// </summary>
		/// <param name="vSubsystemName">The name of the Subsystem (as it would be given as its Name property value)</param>
		/// <returns>The generated cSubsystemSource instance</returns>
		public static cSubsystemSource FromHardCoding( string vSubsystemName )
		{
			cSubsystemSource ret;

			// With no host class, GenerateSubsystemInstance picks the concrete class from the name
			// alone.
			ret = new cSubsystemSource();
			ret.pvSrcType = eSubsystemSourceType.Hardcoded;
			ret.pvSubsystemName = vSubsystemName;

			return ret;
		}

		/// <summary>
		/// Evaluates whether or not the Subsystem with a given name is hard-coded
		/// </summary>
		/// <param name="vSubsystemName">The name of the Subsystem (as it would be given as its Name property value)</param>
		/// <returns>True if the Subsystem is hard-coded</returns>
		public static bool IsHardCoded( string vSubsystemName )
		{
			// Trims and lowercases first, so " LoggingSystem " matches. A null name throws. This
			// list has to stay in step with the hard-coded switch in GenerateSubsystemInstance.
			switch ( vSubsystemName.Trim().ToLower() )
			{
				case "loggingsystem": return true;
				case "networksystem": return true;
				case "playersystem": return true;
				default: return false;
			}
		}

		/// <summary>
		/// The type of source a set of source information describes
		/// </summary>
		public eSubsystemSourceType SourceType { get { return pvSrcType; } }

		#endregion

		#region Storage

		/// <summary>
		/// Serializes the current state of the cSubsystemSource instance to a String instance
		/// </summary>
		/// <returns>The text representing the state of the cSubsystemSource instance</returns>
		public string ToString()
		{
			// One line of fields split by '|': the type and the name, then for a script its
			// language, and for a script or an assembly its file and class name.
			// e.g. "ScriptFile|EchoSystem|CSharp|/srv/Echo.cs|Echo.EchoSystem"
			switch ( pvSrcType )
			{
				case eSubsystemSourceType.ScriptFile: return string.Join( "|", pvSrcType, pvSubsystemName, pvScriptLanguage, pvSourceFile, pvClassName );
				case eSubsystemSourceType.AssemblyFile: return string.Join( "|", pvSrcType, pvSubsystemName, pvSourceFile, pvClassName );
				default: return pvSrcType + "|" + pvSubsystemName;
			}
		}

		/// <summary>
		/// Deserializes a String instance and generates a cSubsystemSource which matches its data
		/// </summary>
		/// <param name="vSourceInfo">The test the cSubsystemSource is to reflect</param>
		/// <returns>The generated cSubsystemSource instance</returns>
		public static cSubsystemSource FromString( string vSourceInfo )
		{
			string[] f = vSourceInfo.Split( '|' );

			switch ( (eSubsystemSourceType)Enum.Parse( typeof( eSubsystemSourceType ), f[ 0 ] ) )
			{
				case eSubsystemSourceType.ScriptFile: return FromScriptFile( f[ 1 ], (eScriptingLanguages)Enum.Parse( typeof( eScriptingLanguages ), f[ 2 ] ), f[ 3 ], f[ 4 ] );
				case eSubsystemSourceType.AssemblyFile: return FromAssemblyFile( f[ 1 ], eScriptingLanguages.CSharp, f[ 2 ], f[ 3 ] );
				case eSubsystemSourceType.Hardcoded: return FromHardCoding( f[ 1 ] );
				default: return FromUnknownSource( f[ 1 ] );
			}
		}

		#endregion

		#region Instance Generation

		/// <summary>
		/// Generates a Server Subsystem class instance based on the state of the cSubsystemSource instance
		/// </summary>
		/// <returns>The generated instance</returns>
		public IServerSubsystem GenerateSubsystemInstance()
		{
			FileStream fi;
			byte[] data;
			cScript script;
			
			// Each source type produces a fresh instance on every call; nothing is cached between
			// calls.
			switch ( pvSrcType )
			{
				case eSubsystemSourceType.AssemblyFile:
					// Assembly.LoadFile needs an absolute path. CreateInstance returns null when
					// the class is not found, and the cast lets that null through. A class that
					// does not implement IServerSubsystem makes the cast throw.
					return (IServerSubsystem)Assembly.LoadFile( pvSourceFile ).CreateInstance( pvClassName );

				case eSubsystemSourceType.Hardcoded:

					// Uses the same trimmed, lowercased match as IsHardCoded; a name accepted
					// there must have a case here.
					switch ( pvSubsystemName.Trim().ToLower() )
					{
						case "loggingsystem":
							return new cLoggingSystem();

						case "networksystem":
							return new cNetworkSystem();

						case "playersystem":
							return new cPlayerSystem();

						default:
							// Another name is generated from the host class it was given, if any.
							if ( pvHostClass != null ) return (IServerSubsystem)Activator.CreateInstance( pvHostClass );
							throw new NotSupportedException( "Unable to generate subsystem instance! No subsystem by the name of \"" + pvSubsystemName + "\" is hard-coded!" );
					}

				case eSubsystemSourceType.ScriptFile:

					// Opened read-only with shared read access, so other readers can open the file
					// at the same time.
					fi = new FileStream( pvSourceFile, FileMode.Open, FileAccess.Read, FileShare.Read, 1024 );

					// The buffer holds the whole file. The int cast below limits this to files
					// shorter than int.MaxValue bytes.
					data = new byte[ fi.Length ];

					using ( fi ) fi.Read( data, 0, (int)fi.Length );
					pvScriptContent = Library.ToString( data );

					script = new cScript( pvScriptLanguage, pvScriptContent );
					// Both the server and core assemblies are referenced so the script can
					// implement IServerSubsystem and use core types.
					script.ReferencedAssemblies.Add( AssInfo.ThisAssembly.FullName );
					script.ReferencedAssemblies.Add( AlbeNo.Core.AssInfo.ThisAssembly.FullName );

					// An instance is created only when compilation reports no errors; otherwise
					// the script object travels with the exception.
					if ( script.CompileResults.Errors.Count == 0 )
						return (IServerSubsystem)script.CompileResults.CompiledAssembly.CreateInstance( pvClassName );
					else
						throw new ScriptCompileFailException( script, "The script for Subsystem \"" + pvSubsystemName + "\" did not compile successfully!" );

				case eSubsystemSourceType.Unknown:
					throw new NotSupportedException( "Unable to generate Subsystem instance from source data! Subsystems cannot be instanciated from \"Unknown\" sources!" );

				default:
					throw new NotSupportedException( "Unable to generate Subsystem instance from source data! Source type \"" + pvSrcType + "\" not recognized!" );
			}

		}

		#endregion
	}
}
