using System;
using System.IO;
using System.Threading;
using AlbeNo.Server;
using AlbeNo.Server.Logging;

namespace AlbeNo.Server.Tests
{
	/// <summary>
	/// A server as the window makes it, with its log kept in a string.
	/// </summary>
	public class ServerHelper : IDisposable
	{
		public cServerApp App = new cServerApp();
		private StringWriter pvLog = new StringWriter();
		private TextWriter pvSyncLog;

		public ServerHelper()
		{
			pvSyncLog = TextWriter.Synchronized(pvLog);
			App.LoggingSystem.Loggers.Add(new cPlainTextLogger(pvSyncLog));
		}

		/// <summary>
		/// The synchronized writer locks itself while writing, so reading takes the same lock.
		/// </summary>
		public string Log { get { lock (pvSyncLog) return pvLog.ToString(); } }
		public eServerAppStatus Status { get { return ((IServerApp)App).ServerStatus; } }

		public void Start()
		{
			((IThreadedServerApp)App).Start();
			WaitFor(() => Status == eServerAppStatus.Running, "the boot");
		}

		public static void WaitFor(Func<bool> vCondition, string vWhat)
		{
			for (DateTime end = DateTime.Now.AddSeconds(20); !vCondition(); Thread.Sleep(20))
				if (DateTime.Now > end) throw new TimeoutException("Timed out waiting for " + vWhat);
		}

		public void Dispose() { if (Status == eServerAppStatus.Running) ((IThreadedServerApp)App).Stop(); }
	}
}
