/*
 * End-to-end logon tests against a running server. A player file for Bob is written into the
 * player system's working path, then a telnet client answers the name and password prompts. A
 * correct password, even padded with spaces, loads Bob with the stats from his file and leaves
 * nobody in creation. A wrong one brings the password prompt back and leaves him unloaded.
 */
using System.IO;
using System.Linq;
using AlbeNo.Server.Player;
using Xunit;

namespace AlbeNo.Server.Tests
{
	public class LogonTests
	{
		/// <summary>
		/// Places Bob's player file where the player system looks, as an operator would.
		/// </summary>
		private static string PlaceBob(cPlayerSystem vPlayers)
		{
			Directory.CreateDirectory(vPlayers.WorkingPath);
			string file = vPlayers.GeneratePfileName("Bob", true);
			File.WriteAllText(file, "<cPlayerCharacter><Name>Bob</Name><Password>secret</Password><baseStr>12</baseStr></cPlayerCharacter>");
			return file;
		}

		[Fact]
		public void AReturningPlayerLogsOnWithThePasswordInHisFile()
		{
			using (ServerHelper s = new ServerHelper())
			{
				s.Start();
				string file = PlaceBob(s.App.PlayerSystem);
				using (TelnetClient c = new TelnetClient())
				{
					c.ReadUntil("player name to begin: ");
					c.Ask("Bob", "To verify your identity, please enter your password: ");
					c.Send(" secret \r\n");
					// The server thread adds him: wait until the list holds him whole, then ask it.
					ServerHelper.WaitFor(() => s.App.PlayerSystem.LoadedPlayers.ToArray().Any(p => p != null && p.Name == "Bob"), "Bob to log on");
					Assert.True(s.App.PlayerSystem.PlayerIsLoaded("Bob"));
					Assert.Empty(s.App.PlayerSystem.PlayersInCreation);
					// Lookup by the lower-case name still finds him, and baseStr 12 can only have
					// come from the file.
					Assert.Equal(12, s.App.PlayerSystem.GetPlayer("bob").baseStr);
				}
				File.Delete(file);
			}
		}

		[Fact]
		public void AWrongPasswordIsAskedAgain()
		{
			using (ServerHelper s = new ServerHelper())
			{
				s.Start();
				string file = PlaceBob(s.App.PlayerSystem);
				using (TelnetClient c = new TelnetClient())
				{
					c.ReadUntil("player name to begin: ");
					c.Ask("Bob", "please enter your password: ");
					c.Ask("guess", "please enter your password: ");
					Assert.False(s.App.PlayerSystem.PlayerIsLoaded("Bob"));
				}
				File.Delete(file);
			}
		}
	}
}
