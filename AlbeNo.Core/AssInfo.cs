using System;
using System.Reflection;

namespace AlbeNo.Core
{
	/// <summary>
	/// GetExecutingAssembly returns the assembly holding this class, which is the core assembly,
	/// whoever calls it.
	/// </summary>
	public class AssInfo
	{
		public static Assembly ThisAssembly { get { return Assembly.GetExecutingAssembly(); } }
		public static Version AssemblyVersion { get { return ThisAssembly.GetName().Version; } }
	}
}
