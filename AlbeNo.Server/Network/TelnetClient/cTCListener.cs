/*
 * Listens for telnet connections on one port across all local addresses and wraps each accepted
 * socket in a cTCDescriptor. Start has to run first: while stopped, Pending reports false and
 * AcceptConnection returns null instead of blocking. Start, Stop and every accepted connection are
 * logged through the host's logging system, tagged with the network subsystem's reference.
 */
using System.Net;
using System.Net.Sockets;
using AlbeNo.Server.Logging.LogEntryTypes;

namespace AlbeNo.Server.Network.TelnetClient
{
    /// <summary>
    /// Summary description for cTCListener.
    /// </summary>
    public class cTCListener
    {
        private TcpListener pListener;
        private int pPort;
        private TelnetClientListenerStatus pStatus;
        private IServerApp pParentServer;

        public cTCListener(int vPort, IServerApp vParentServer)
        {
            pPort = vPort;
            // Ports below 1024 fall back to 4000: 23 becomes 4000, while 5000 is kept.
            if (pPort < 1024) pPort = 4000; // if pPort isn't valid
            pListener=new TcpListener(IPAddress.Any, pPort);
            pParentServer=vParentServer;
            pStatus=TelnetClientListenerStatus.Stopped;
        }

        /// <summary>
        /// If TcpListener.Start throws, for example because the port is taken, status stays Stopped
        /// and nothing is logged.
        /// </summary>
        public void Start()
        {
            pListener.Start();
            pStatus = TelnetClientListenerStatus.Started;
            ParentServer.LoggingSystem.WriteLogEntry(new SubsystemLogEntry("Telnet Listener STARTED on " + IPEndPointToString(LocalEndPoint),
                                                                            System.DateTime.Now, this, System.Reflection.MethodBase.GetCurrentMethod(),
                                                                            ParentServer.NetworkSystem.CreateReference(),
                                                                            ELogEntryType.GenericNotification ) );
        }

        public bool Pending
        {
            get
            {
                // TcpListener.Pending throws when the listener is not started, so a stopped
                // listener simply reports false.
                if (pStatus == TelnetClientListenerStatus.Started)
                    return pListener.Pending();
                else
                    return false;
            }
        }

        public TelnetClientListenerStatus Status
        {
            get { return pStatus; }
        }

        public void Stop()
        {
            pListener.Stop();
            pStatus = TelnetClientListenerStatus.Stopped;

            string msg = "";
            msg = "Telnet Listener on - " + IPEndPointToString(LocalEndPoint) + " STOPPED.";
            ParentServer.LoggingSystem.WriteLogEntry(new SubsystemLogEntry(msg,
                                                                            System.DateTime.Now, this, System.Reflection.MethodBase.GetCurrentMethod(),
                                                                            ParentServer.NetworkSystem.CreateReference(),
                                                                            ELogEntryType.GenericNotification ) );
        }

        private string IPEndPointToString(IPEndPoint IPEP)
        {
            return AlbeNo.Core.MUD.Text.Library.IPEndPointToString(IPEP);
        }
        
        /// <summary>
        /// Returns null when no client is waiting, so it can be polled every pulse; when Pending is
        /// true, AcceptSocket returns at once.
        /// </summary>
        public cTCDescriptor AcceptConnection()
        {
            if (!this.Pending)
                return null;
            else
            {
                cTCDescriptor outTCD;
                
                // The descriptor records both end points and queues the logon request as its first
                // package.
                outTCD = new cTCDescriptor(pListener.AcceptSocket(), pParentServer);
                string logMsg="";
                logMsg="OPEN TELNET - " + IPEndPointToString(outTCD.LocalEndPoint) + " from " + IPEndPointToString(outTCD.RemoteEndPoint) + "";
                ParentServer.LoggingSystem.WriteLogEntry(new SubsystemLogEntry(logMsg,
                                                                                System.DateTime.Now, this, System.Reflection.MethodBase.GetCurrentMethod(),
                                                                                ParentServer.NetworkSystem.CreateReference(),
                                                                                ELogEntryType.GenericNotification ) );

                return outTCD;
            }
        }

        public int Port
        {
            get { return pPort; }
        }

        public IServerApp ParentServer
        {
            get { return pParentServer; }
        }

        /// <summary>
        /// Built from loopback and the port rather than the bound address, so log lines name the
        /// loopback address even though connections arrive on every interface.
        /// </summary>
        public IPEndPoint LocalEndPoint
        {
            get { return new IPEndPoint(IPAddress.Loopback, Port); }
        }
    }
}
