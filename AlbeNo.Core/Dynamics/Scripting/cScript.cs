using System;
using System.CodeDom.Compiler;
using System.Collections.Specialized;
using System.Reflection;
using Microsoft.CSharp;

namespace AlbeNo.Core.Dynamics.Scripting
{
	/// <summary>
	/// The languages a script can be written in; Mono has no Visual Basic compiler for scripts.
	/// </summary>
	public enum eScriptingLanguages
	{
		CSharp
	}

	/// <summary>
	/// A script's source, compiled in memory the first time its results are read
	/// </summary>
	public class cScript
	{
		private eScriptingLanguages pvLanguage;
		private string pvSource;
		private CompilerResults pvCompileResults;

		/// <summary>
		/// Full names of the assemblies the script uses; each must be loadable by that name.
		/// </summary>
		public StringCollection ReferencedAssemblies = new StringCollection();

		public cScript( eScriptingLanguages vLanguage, string vSource )
		{
			pvLanguage = vLanguage;
			pvSource = vSource;
		}

		public CompilerResults CompileResults
		{
			get
			{
				if ( pvCompileResults == null )
				{
					CompilerParameters options = new CompilerParameters();
					options.GenerateInMemory = true;
					foreach ( string name in ReferencedAssemblies ) options.ReferencedAssemblies.Add( Assembly.Load( name ).Location );

					pvCompileResults = new CSharpCodeProvider().CompileAssemblyFromSource( options, pvSource );
				}
				return pvCompileResults;
			}
		}
	}

	/// <summary>
	/// Thrown when a script does not compile; it carries the script and so its compile results.
	/// </summary>
	public class ScriptCompileFailException : Exception
	{
		public cScript Script;

		public ScriptCompileFailException( cScript vScript, string vMessage ) : base( vMessage ) { Script = vScript; }
	}
}
