using System.Linq;
using System.Net.Sockets;
using System.Threading;
using AlbeNo.Server;
using AlbeNo.Server.Logging.LogEntryTypes;
using Xunit;

namespace AlbeNo.Server.Tests
{
	public class ServerAppTests
	{
		[Fact]
		public void StartBootsAllSubsystemsAndListensAndStopShutsDown()
		{
			using (ServerHelper s = new ServerHelper())
			{
				Assert.Equal(eServerAppStatus.Initialized, s.Status);
				s.Start();
				Assert.Contains("AlbeNo Server SUCCESSFULLY BOOTED.", s.Log);
				Assert.Contains("Telnet Listener STARTED on 127.0.0.1:4000", s.Log);
				// Each subsystem logs its tag, a space, a tab and then each of the four boot
				// steps.
				foreach (string tag in new[] { "[NETWORK]", "[PLAYER]" })
					foreach (string step in new[] { "INITIALIZING...", "INITIALIZED.", "STARTING...", "RUNNING." })
						Assert.Contains(tag + " \t" + step, s.Log);
				// The logging system is running before any logger is added, so its steps are kept
				// only among its entries.
				Assert.Equal(new[] { "INITIALIZED.", "STARTING...", "RUNNING." }, s.App.LoggingSystem.AllLogEntries
					.OfType<SubsystemLogEntry>().Where(e => e.SourceSubsystem.Name == "LoggingSystem").Select(e => e.EntryText).Take(3));
				Assert.Contains("AlbeNo.Core", s.Log);
				Assert.Contains("AlbeNo.Server", s.Log);
				using (TcpClient client = new TcpClient("127.0.0.1", 4000)) Assert.True(client.Connected);

				((IThreadedServerApp)s.App).Stop();
				Assert.Equal(eServerAppStatus.Stopped, s.Status);
				Assert.Contains("AlbeNo Server SHUTTING-DOWN...", s.Log);
				Assert.Contains("Telnet Listener on - 127.0.0.1:4000 STOPPED.", s.Log);

				// Started again, it boots once more and logs to the same loggers.
				s.Start();
				// Splitting on the boot line gives one more piece than there are occurrences, so
				// subtracting 1 counts two boots.
				Assert.Equal(2, s.Log.Split(new[] { "AlbeNo Server SUCCESSFULLY BOOTED." }, System.StringSplitOptions.None).Length - 1);
				using (TcpClient client = new TcpClient("127.0.0.1", 4000)) Assert.True(client.Connected);
			}
		}

		[Fact]
		public void RunBootsOnTheCallersThreadUntilStopped()
		{
			using (ServerHelper s = new ServerHelper())
			{
				// Run blocks, so it runs on its own thread while the test waits for Running, then
				// joins it with a ten-second limit.
				Thread runner = new Thread(() => ((IUnthreadedServerApp)s.App).Run());
				runner.Start();
				ServerHelper.WaitFor(() => s.Status == eServerAppStatus.Running, "Run's boot");
				Assert.Contains("Telnet Listener STARTED on 127.0.0.1:4000", s.Log);

				((IThreadedServerApp)s.App).Stop();
				Assert.True(runner.Join(10000));
				Assert.Equal(eServerAppStatus.Stopped, s.Status);
			}
		}
	}
}
