/*
 * Tests for cSubsystemSource, which records where a subsystem comes from. ListedSubsystem writes
 * one source into the registry list under a key named by the assembly version, and removes it on
 * dispose. BootsAndPulses starts a server with that listing and checks that PulseCounterSystem was
 * initialized, kept its source type and received pulses. It is run once for a script compiled at
 * boot and once for an assembly compiled beforehand. Other tests check that a broken script fails
 * Run with ScriptCompileFailException and that sources round-trip through their strings.
 */
using System;
using System.CodeDom.Compiler;
using System.IO;
using AlbeNo.Core.Dynamics.Scripting;
using AlbeNo.Server.SubsystemManagement;
using Microsoft.CSharp;
using Microsoft.Win32;
using Xunit;

namespace AlbeNo.Server.Tests
{
	/// <summary>
	/// Lists one subsystem in the server's configuration, and leaves the registry as it was found.
	/// </summary>
	public class ListedSubsystem : IDisposable
	{
		private const string ServerKey = "Software\\AlbeNo.Server";
		/// <summary>
		/// Recorded at construction so Dispose deletes the whole server key only when it did not
		/// exist before.
		/// </summary>
		private bool pvKeyExisted = Registry.LocalMachine.OpenSubKey(ServerKey) != null;
		/// <summary>
		/// Opened anew each time: Mono's registry loses changes made through a key that was open
		/// while the server opened and closed the same key.
		/// </summary>
		private static RegistryKey List() { return Registry.LocalMachine.CreateSubKey(ServerKey + "\\" + AssInfo.AssemblyVersion.ToString(3) + "\\Configuration\\SubsystemManager\\List"); }

		/// <summary>
		/// The value name is the subsystem name and the data is the source's string form.
		/// </summary>
		public ListedSubsystem(cSubsystemSource vSource) { using (RegistryKey list = List()) list.SetValue(vSource.SubsystemName, vSource.ToString()); }

		public void Dispose()
		{
			using (RegistryKey list = List()) list.DeleteValue("PulseCounterSystem");
			if (!pvKeyExisted) Registry.LocalMachine.DeleteSubKeyTree(ServerKey);
		}
	}

	public class SubsystemSourceTests
	{
		/// <summary>
		/// The script is expected in a Data folder beside the test assembly.
		/// </summary>
		private static readonly string Script = Path.Combine(Path.GetDirectoryName(typeof(SubsystemSourceTests).Assembly.Location), "Data", "PulseCounterSystem.cs");
		private const string Class = "ScriptedSubsystems.PulseCounterSystem";

		private static void BootsAndPulses(cSubsystemSource vSource)
		{
			using (new ListedSubsystem(vSource))
			using (ServerHelper s = new ServerHelper())
			{
				s.Start();
				Assert.Contains("[COUNTER] \tINITIALIZED.", s.Log);
				Assert.Contains("[COUNTER] \tRUNNING.", s.Log);
				cSubsystemReference counter = s.App.SubsystemManager.GetSubsystem("PulseCounterSystem");
				Assert.Equal(vSource.SourceType, counter.Source.SourceType);
				// Pulses is read by reflection because the class is compiled at run time and not
				// referenced by the tests; a value above 0 shows that the server pulsed the
				// subsystem.
				ServerHelper.WaitFor(() => (int)counter.Subsystem.GetType().GetField("Pulses").GetValue(counter.Subsystem) > 0, "a pulse");
			}
		}

		[Fact]
		public void ScriptFileSubsystemIsCompiledBootedAndPulsed()
		{
			BootsAndPulses(cSubsystemSource.FromScriptFile("PulseCounterSystem", eScriptingLanguages.CSharp, Script, Class));
		}

		[Fact]
		public void AHardCodedSourceWithAHostClassMakesThatClass()
		{
			Assert.IsType<AlbeNo.Server.Network.cNetworkSystem>(cSubsystemSource.FromHardCoding("TelnetSystem", typeof(AlbeNo.Server.Network.cNetworkSystem)).GenerateSubsystemInstance());
		}

		[Fact]
		public void AssemblyFileSubsystemIsLoadedBootedAndPulsed()
		{
			// References System.dll and the server's own assembly so the script compiles, and
			// writes the output to a uniquely named temp file.
			CompilerParameters options = new CompilerParameters(new[] { "System.dll", typeof(cServerApp).Assembly.Location },
				Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".dll"));
			Assert.Empty(new CSharpCodeProvider().CompileAssemblyFromFile(options, Script).Errors);
			BootsAndPulses(cSubsystemSource.FromAssemblyFile("PulseCounterSystem", eScriptingLanguages.CSharp, options.OutputAssembly, Class));
		}

		[Fact]
		public void AScriptThatDoesNotCompileFailsTheBoot()
		{
			string broken = Path.GetTempFileName();
			// Dropping the semicolon after Pulses++ makes the copy fail to compile while the rest
			// of the file stays the same.
			File.WriteAllText(broken, File.ReadAllText(Script).Replace("Pulses++;", "Pulses++"));
			using (new ListedSubsystem(cSubsystemSource.FromScriptFile("PulseCounterSystem", eScriptingLanguages.CSharp, broken, Class)))
			{
				cServerApp app = new cServerApp();
				// Run is called on the test thread so the compile failure reaches the test as an
				// exception; its message names the subsystem in quotes, and the errors stay on its
				// Script.
				ScriptCompileFailException e = Assert.Throws<ScriptCompileFailException>(() => app.Run());
				Assert.Contains("\"PulseCounterSystem\"", e.Message);
				Assert.NotEmpty(e.Script.CompileResults.Errors);
			}
			File.Delete(broken);
		}

		[Fact]
		public void SourcesReadBackFromTheirStrings()
		{
			foreach (cSubsystemSource source in new[] {
				cSubsystemSource.FromScriptFile("PulseCounterSystem", eScriptingLanguages.CSharp, "/srv/Counter.cs", Class),
				cSubsystemSource.FromAssemblyFile("PulseCounterSystem", eScriptingLanguages.CSharp, "/srv/Counter.dll", Class),
				cSubsystemSource.FromHardCoding("NetworkSystem"),
				cSubsystemSource.FromUnknownSource("Mystery") })
			{
				cSubsystemSource back = cSubsystemSource.FromString(source.ToString());
				Assert.Equal(source.SourceType, back.SourceType);
				Assert.Equal(source.SubsystemName, back.SubsystemName);
				Assert.Equal(source.ToString(), back.ToString());
			}
			// A string in the pipe-separated form type|name|language|path|class parses back to
			// exactly the same text.
			Assert.Equal("ScriptFile|PulseCounterSystem|CSharp|/srv/Counter.cs|" + Class, cSubsystemSource.FromString("ScriptFile|PulseCounterSystem|CSharp|/srv/Counter.cs|" + Class).ToString());
		}
	}
}
