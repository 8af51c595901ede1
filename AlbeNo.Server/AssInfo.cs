/*
 * Gives static access to the assembly holding this code, with its simple name and version.
 */
using System;
using System.Reflection;

namespace AlbeNo.Server
{
	public class AssInfo
	{
		#region Information Members
		/// <summary>
		/// GetExecutingAssembly returns the assembly containing this class, so callers in other
		/// assemblies still get this library rather than their own.
		/// </summary>
		public static Assembly ThisAssembly { get { return Assembly.GetExecutingAssembly(); } }
		public static string AssembyName { get { return ThisAssembly.GetName().Name; } }
		public static Version AssemblyVersion { get { return ThisAssembly.GetName().Version; } }
		#endregion
	}
}
