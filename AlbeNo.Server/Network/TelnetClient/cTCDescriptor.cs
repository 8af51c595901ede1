using System.Collections;
using System.Net.Sockets;
using AlbeNo.Core.MUD.Entities.Common;
using AlbeNo.Core.MUD.Entities.PC;
using AlbeNo.Core.MUD.Text;

namespace AlbeNo.Server.Network.TelnetClient
{
    /// <summary>
    /// Summary description for cTCDescriptor.
    /// </summary>
    public class cTCDescriptor
    {
        /// <summary>
        /// Upper limit for both one socket read and an unfinished input line held between calls.
        /// </summary>
        public const int MAX_INPUT_CHUNK = 1024;
        
        private Socket pSckt;
        private Queue pInputQueue;
        /// <summary>
        /// Received text that has not yet ended in a newline; only complete lines reach InputQueue.
        /// </summary>
        private string pPreInputQueue;

        private cTelnetRequestPackage pCurrentTRP;

        private cPlayerCharacter pCharacterInCreation;
        private ICharacter pCharacter;
        private IServerApp pParentServer;

        System.Timers.Timer pStatusUpdateTimer;

        /// <summary>
        /// Pending request packages for this connection; the constructor puts the player-name logon
        /// request on it first.
        /// </summary>
        public Stack TRPStack;

        public Queue InputQueue
        {
            get { return pInputQueue; }
        }

        public ICharacter Character
        {
            get { return pCharacter; }
            set { pCharacter = value; }
        }

        public cPlayerCharacter CharacterInCreation
        {
            get { return pCharacterInCreation; }
            set { pCharacterInCreation = value; }
        }

        public cTelnetRequestPackage CurrentTRP
        {
            get { return pCurrentTRP; }
        }

        public Socket Socket
        {
            get { return pSckt; }
        }

        /// <summary>
        /// Set once the client is seen to have closed its connection, which the socket itself
        /// does not report until a send fails.
        /// </summary>
        private bool pClosed;

        public bool Connected
        {
            get { return !pClosed && pSckt.Connected; }
        }

        private void ImmediateWrite(cPlainTextBuilder FT)
        {
            string outStr = FT.Text;
            byte[] outBuffer = Library.ToByteArray(outStr);
            pSckt.Send(outBuffer);
        }

        private void ImmediateWrite(ISingleFormattedText FT)
        {
            string outStr = FT.Text;
            byte[] outBuffer = Library.ToByteArray(outStr);
            pSckt.Send(outBuffer);
        }

        /// <summary>
        /// The text is queued on TRPStack, not sent immediately; what happens next depends on
        /// whoever reads the stack.
        /// </summary>
        public void SendString(string vText)
        {
            cTelnetRequestPackage trp = new cTelnetRequestPackage(
                new cPlainTextBuilder(vText));
            TRPStack.Push(trp);
        }

        /// <summary>
        /// Sends the top of TRPStack when no package is current. A package that needs no response
        /// is done once written, so the next one goes out in the same pulse; one that needs a
        /// response stays current until PulseInput answers it.
        /// </summary>
        public void PulseOutput()
        {
            try
            {
                while (pCurrentTRP == null && TRPStack.Count > 0)
                {
                    pCurrentTRP = (cTelnetRequestPackage)TRPStack.Pop();
                    ImmediateWrite(pCurrentTRP.Msg);
                    pCurrentTRP.OutputSent = true;
                    if (!pCurrentTRP.RequiresResponse) pCurrentTRP = null;
                }
            }
            catch (SocketException) { pClosed = true; }
        }

        /// <summary>
        /// Hands one whole input line to the current package's handler, which dequeues it; a line
        /// that nothing awaits is absorbed. A readable socket with nothing to read has been closed.
        /// </summary>
        public void PulseInput()
        {
            try
            {
                if (pSckt.Poll(0, SelectMode.SelectRead) && pSckt.Available == 0) { pClosed = true; return; }
                UpdateInputQueue();
            }
            catch (SocketException) { pClosed = true; return; }

            if (pInputQueue.Count == 0) return;

            cTelnetRequestPackage trp = pCurrentTRP;
            if (trp != null && trp.RequiresResponse)
            {
                pCurrentTRP = null;
                trp.RH(this);
            }
            else
                ResponseHandlers.Misc.AbsorbInput(this);
        }

        public void UpdateInputQueue()
        {
            byte[] a;

            if (pSckt.Available > 0)
            {
                // The read is limited to the bytes already available, so Receive does not wait for
                // more data.
                a = new byte[System.Math.Min(pSckt.Available, MAX_INPUT_CHUNK)];
                pSckt.Receive(a);
                pPreInputQueue = pPreInputQueue + Library.ToString(a);
            }

            // These next 4 lines are a slow but sure method of basically removing all
            // \n and \r entries, then adding in just \n where each command is split

            pPreInputQueue = pPreInputQueue.Replace("\n\r", "\n");
            // "\n\r" is handled before "\r\n" so each of those pairs becomes one newline and not
            // two.
            pPreInputQueue = pPreInputQueue.Replace("\r\n", "\n");
            pPreInputQueue = pPreInputQueue.Replace("\n", "\n");
            pPreInputQueue = pPreInputQueue.Replace("\r", "\n");

            // 0x08 == backspace
            int j = 0;
            int k = 0;
            // A backspace removes itself and the character before it, except that a newline is
            // kept, so an edit cannot reach into a previous command. For "ab\b\bc" the string
            // becomes "c". A backspace at the very start is never removed.
            for (j = 0, k = pPreInputQueue.Length - 1; j < k; j++)
            {
                if (pPreInputQueue[j + 1] == 0x08)
                {
                    if (pPreInputQueue[j] == '\n')
                        pPreInputQueue = pPreInputQueue.Remove(j + 1, 1);
                    else
                    {
                        pPreInputQueue = pPreInputQueue.Remove(j, 2);
                        // the character before the removed pair now faces what followed it
                        if (j > 0) j--;
                    }

                    k = pPreInputQueue.Length - 1;
                    // The index steps back after a removal, so consecutive backspaces are each
                    // matched against the text that is left.
                    j--;
                } // if
            } // for j
            
            string stuff;
            // Everything up to the last newline is split into commands; text after it stays
            // buffered. "look\n\nsay" queues "look" and "" and keeps "say".
            if (pPreInputQueue.LastIndexOf('\n') >= 0)
            {
                stuff = "";
                while (pPreInputQueue.LastIndexOf('\n') >= 0)
                {
                    if (pPreInputQueue[0] == '\n')
                    {
                        pPreInputQueue = pPreInputQueue.Remove(0, 1);
                        pInputQueue.Enqueue(stuff.Clone());
                        stuff = "";
                    }
                    else
                    {
                        stuff = stuff + pPreInputQueue[0];
                        pPreInputQueue = pPreInputQueue.Remove(0, 1);
                    }
                }
            } // if pPreInputQueue.LastIndexOf('\n') >= 0

            // an unfinished command line is kept to at most MAX_INPUT_CHUNK characters
            if (pPreInputQueue.Length > MAX_INPUT_CHUNK)
                pPreInputQueue = pPreInputQueue.Substring(0, MAX_INPUT_CHUNK);

        }

        public cTCDescriptor(Socket vSckt, IServerApp vParentServer)
        {
            pSckt = vSckt;
            pRemoteEndPoint = (System.Net.IPEndPoint)vSckt.RemoteEndPoint;
            pLocalEndPoint = (System.Net.IPEndPoint)vSckt.LocalEndPoint;
            pInputQueue = new Queue();
            TRPStack = new Stack();
            pPreInputQueue = "";
            pParentServer = vParentServer;
            pCurrentTRP = null;

            TRPStack.Push(RequestPackages.Logon.GetPlayerName);
        }

        public IServerApp ParentServer
        {
            get { return pParentServer; }
        }

        /// <summary>
        /// Kept from the connection's start: a socket whose send failed no longer reports them.
        /// </summary>
        private System.Net.IPEndPoint pRemoteEndPoint;
        private System.Net.IPEndPoint pLocalEndPoint;

        public System.Net.IPEndPoint RemoteEndPoint
        {
            get { return pRemoteEndPoint; }
        }

        public System.Net.IPEndPoint LocalEndPoint
        {
            get { return pLocalEndPoint; }
        }
    }
}
