/*
 * Tests pausing the threaded server. While it is paused, a line sent by a client gets no reply
 * until Start resumes the application thread, and Stop still shuts the listener down from the
 * paused state.
 */
using System.Threading;
using AlbeNo.Server;
using Xunit;

namespace AlbeNo.Server.Tests
{
	public class PauseTests
	{
		[Fact]
		public void PauseHoldsTelnetRepliesUntilStartResumes()
		{
			using (ServerHelper s = new ServerHelper())
			{
				s.Start();
				TelnetClient c = new TelnetClient();
				c.ReadUntil("player name to begin: ");
				((IThreadedServerApp)s.App).Pause();
				Assert.Equal(eServerAppStatus.Paused, s.Status);
				Assert.Contains("AlbeNo Server application thread PAUSING", s.Log);

				c.Send("Ann\r\n");
				// Half a second with no bytes arriving is taken as the server holding its reply.
				Thread.Sleep(500);
				Assert.Equal(0, c.Socket.Available);

				((IThreadedServerApp)s.App).Start();
				Assert.Equal(eServerAppStatus.Running, s.Status);
				Assert.Contains("AlbeNo Server application thread RESUMING", s.Log);
				c.ReadUntil("be used to access your character:   ");
				c.Dispose();
			}
		}

		[Fact]
		public void StopWhilePausedShutsDown()
		{
			using (ServerHelper s = new ServerHelper())
			{
				s.Start();
				((IThreadedServerApp)s.App).Pause();
				((IThreadedServerApp)s.App).Stop();
				Assert.Equal(eServerAppStatus.Stopped, s.Status);
				Assert.Contains("Telnet Listener on - 127.0.0.1:4000 STOPPED.", s.Log);
			}
		}
	}
}
