/*
 * Drives the telnet side of the server. TelnetClient is the client end of a socket: it sends text
 * one byte per character, and ReadUntil gathers received text up to an expected marker while
 * keeping anything after it for the next read. The creation flow runs against a started server
 * with two clients at once. The other tests build a lone cTCDescriptor on a loopback socket
 * through Connect and pulse it by hand.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using AlbeNo.Core.MUD.Entities.PC;
using AlbeNo.Core.MUD.Text;
using AlbeNo.Server.Network.TelnetClient;
using Xunit;

namespace AlbeNo.Server.Tests
{
	/// <summary>
	/// A telnet client's end of a connection
	/// </summary>
	public class TelnetClient : IDisposable
	{
		public Socket Socket;
		private StringBuilder pvSeen = new StringBuilder();

		public TelnetClient(Socket vSocket) { Socket = vSocket; }
		public TelnetClient() : this(new TcpClient("127.0.0.1", 4000).Client) { }

		public void Send(string vText) { Socket.Send(Library.ToByteArray(vText)); }

		/// <summary>
		/// Reads until vText has arrived and returns all that came with it.
		/// </summary>
		public string ReadUntil(string vText)
		{
			byte[] buffer = new byte[4096];
			ServerHelper.WaitFor(() =>
			{
				// Receives only when bytes are waiting, so the poll never blocks; Take trims the
				// buffer to the count Receive returned.
				if (Socket.Available > 0) pvSeen.Append(Library.ToString(buffer.Take(Socket.Receive(buffer)).ToArray()));
				return pvSeen.ToString().Contains(vText);
			}, "\"" + vText + "\" after \"" + pvSeen + "\"");
			string seen = pvSeen.ToString();
			// Everything up to and including the first vText is returned and removed, and later
			// text waits for the next call; with "ab>cd" seen and vText ">", "ab>" is returned and
			// "cd" stays.
			int end = seen.IndexOf(vText) + vText.Length;
			pvSeen.Remove(0, end);
			return seen.Substring(0, end);
		}

		public string Ask(string vLine, string vUntil) { Send(vLine + "\r\n"); return ReadUntil(vUntil); }

		public void Dispose() { Socket.Close(); }
	}

	public class TelnetTests
	{
		/// <summary>
		/// A descriptor on the server end of a fresh loopback connection, as the listener makes it.
		/// </summary>
		private static cTCDescriptor Connect(out TelnetClient vClient)
		{
			// Port 0 lets the system pick a free port, so this does not clash with a server on
			// 4000; the listener stops once its one socket is accepted.
			TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			vClient = new TelnetClient(new TcpClient("127.0.0.1", ((IPEndPoint)listener.LocalEndpoint).Port).Client);
			cTCDescriptor d = new cTCDescriptor(listener.AcceptSocket(), null);
			listener.Stop();
			return d;
		}

		[Fact]
		public void NewPlayerCreationFlowOverTelnet()
		{
			using (ServerHelper s = new ServerHelper())
			{
				s.Start();
				using (TelnetClient c = new TelnetClient())
				using (TelnetClient other = new TelnetClient())
				{
					Assert.Contains("AlbeNo.Core", c.ReadUntil("Please enter your player name to begin: "));
					other.ReadUntil("player name to begin: ");
					c.Ask("Ann", "be used to access your character:   ");
					other.Ask("Cy", "be used to access your character:   ");
					c.Ask("one", "to verify it: ");
					// A mismatched second entry sends the player back to the first password
					// prompt.
					Assert.Contains("did not match", c.Ask("two", "be used to access your character:   "));
					c.Ask("pw", "to verify it: ");
					Assert.Contains("matched", c.Ask("pw", "(N)euter: "));
					Assert.Contains("not a valid gender", c.Ask("x", "(N)euter: "));
					// "girl" is accepted and stored as Female on Ann's descriptor, which is found
					// among ActiveDescriptors by the name of the character in creation.
					string menu = c.Ask("girl", "(Stat Rolling Menu)> ");
					Assert.Contains("*FEMALE*", menu);
					Assert.Equal(eGender.Female, s.App.NetworkSystem.ActiveDescriptors.Cast<cTCDescriptor>().Single(d => d.CharacterInCreation?.Name == "Ann").CharacterInCreation.Gender);
					Assert.Contains("\tAnn\n\r\t---\n\r", menu);

					string rerolled = c.Ask("REROLL", "(Stat Rolling Menu)> ");
					// Takes the number after each three-letter tag in "(XXX) : n"; all seven stats
					// must lie between 8 and 15.
					int[] stats = Regex.Matches(rerolled, @"\(\w\w\w\) : (\d+)").Cast<Match>().Select(m => int.Parse(m.Groups[1].Value)).ToArray();
					Assert.Equal(7, stats.Length);
					Assert.All(stats, v => Assert.InRange(v, 8, 15));

					Assert.Contains("Halfling", c.Ask("help races", "(Stat Rolling Menu)> "));
					Assert.Contains("\"Dwarf\"\n\rAverage Lifespan:        250 years", c.Ask("HELP RACE dWARF", "(Stat Rolling Menu)> "));
					Assert.Contains("was not found", c.Ask("help race orc", "(Stat Rolling Menu)> "));
					Assert.Contains("you must specify a race", c.Ask("help race", "(Stat Rolling Menu)> "));
					Assert.Contains("Help topic not found", c.Ask("help stats", "(Stat Rolling Menu)> "));
					Assert.Contains("HELP SYNTAX", c.Ask("help", "(Stat Rolling Menu)> "));
					// An unknown command gets nothing but the prompt again.
					Assert.Equal("(Stat Rolling Menu)> ", c.Ask("dance", "(Stat Rolling Menu)> "));

					Assert.Contains("Please re-enter your password", other.Ask("secret", "to verify it: "));
				}
				// The closes are logged only once the server notices the disposed sockets, so the
				// test waits for both.
				ServerHelper.WaitFor(() => Regex.Matches(s.Log, @"\[NETWORK\] \tCLOSE TELNET - 127.0.0.1:4000 from ").Count == 2, "both closes, tagged NETWORK");
				Assert.Equal(2, Regex.Matches(s.Log, "OPEN TELNET - 127.0.0.1:4000 from ").Count);
			}
		}

		[Fact]
		public void PackagesGoOutTopFirstAndOneAwaitingAResponseStaysCurrent()
		{
			TelnetClient c;
			cTCDescriptor d = Connect(out c);
			string answered = null;
			// Cleared first so only the two pushed packages go out; "ask;" is pushed last and so
			// is sent first.
			d.TRPStack.Clear();
			d.TRPStack.Push(new cTelnetRequestPackage(new cPlainTextBuilder("after;")));
			d.TRPStack.Push(new cTelnetRequestPackage(new cPlainTextBuilder("ask;"), x => answered = (string)x.InputQueue.Dequeue()));
			// Text from SendString goes out ahead of the packages on the next PulseOutput, giving
			// "first;ask;".
			d.SendString("first;");

			d.PulseOutput();
			Assert.Equal("first;ask;", c.ReadUntil("ask;"));
			// Output stops at the package that needs a response: it stays current, and "after;"
			// remains on the stack.
			Assert.True(d.CurrentTRP.RequiresResponse);
			Assert.Equal(1, d.TRPStack.Count);

			c.Send("half");
			ServerHelper.WaitFor(() => d.Socket.Available > 0, "the input");
			d.PulseInput();
			// A partial line with no line end is not handed to the handler.
			Assert.Null(answered);
			c.Send(" line\r\n");
			ServerHelper.WaitFor(() => d.Socket.Available > 0, "the rest");
			d.PulseInput();
			Assert.Equal("half line", answered);
			// Once the handler takes the line, the current package is cleared, so the next pulse
			// sends the rest of the stack.
			Assert.Null(d.CurrentTRP);

			d.PulseOutput();
			Assert.Equal("after;", c.ReadUntil("after;"));
			c.Send("nobody asked\r\n");
			ServerHelper.WaitFor(() => d.Socket.Available > 0, "the line");
			d.PulseInput();
			// With no package awaiting input, a received line is not left in the queue.
			Assert.Empty(d.InputQueue);
			c.Dispose();
		}

		[Fact]
		public void InputIsSplitIntoLinesWithBackspacesApplied()
		{
			TelnetClient c;
			cTCDescriptor d = Connect(out c);
			// These 24 bytes give "look" and one empty line from "\r\n\n\r", then "say"; each \b
			// removes the character before it, so "ab\b\bc" becomes "c" and "\by" becomes "y", and
			// the trailing "s" waits without a line end.
			c.Send("look\r\n\n\rsay\rab\b\bc\nx\n\by\ns");
			ServerHelper.WaitFor(() => d.Socket.Available >= 24, "the input");
			d.UpdateInputQueue();
			Assert.Equal(new object[] { "look", "", "say", "c", "x", "y" }, d.InputQueue.ToArray());
			c.Send("ay\n");
			ServerHelper.WaitFor(() => d.Socket.Available > 0, "the rest");
			d.UpdateInputQueue();
			// The held "s" joins the next input to make "say".
			Assert.Equal("say", d.InputQueue.ToArray().Last());
			c.Dispose();
		}

		[Fact]
		public void AClientThatClosesIsNoLongerConnected()
		{
			TelnetClient c;
			cTCDescriptor d = Connect(out c);
			d.PulseOutput();
			Assert.True(d.Connected);
			c.Dispose();
			// The pause gives the close time to reach the server end before the pulses look for
			// it.
			Thread.Sleep(100);
			d.PulseInput();
			d.PulseOutput();
			Assert.False(d.Connected);
			// The remote end point is still readable after the connection is gone.
			Assert.Equal(IPAddress.Loopback, d.RemoteEndPoint.Address);
		}
	}
}
