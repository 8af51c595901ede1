/*
 * One message for a telnet client, plus an optional handler for its reply.
 * cTCDescriptor.PulseOutput sends Msg, sets OutputSent and keeps the package current only while
 * RequiresResponse is true; PulseInput then clears it and calls RH with the descriptor.
 */
using System;
using AlbeNo.Core.MUD.Text;

namespace AlbeNo.Server.Network.TelnetClient
{
    /// <summary>
    /// Summary description for cTelnetRequestPackage.
    /// </summary>
    public class cTelnetRequestPackage : IDisposable
    {
        private ISingleFormattedText pMessage;
        private TCResponseHandler pResponseHandler;
        private bool pOutputSent;
        private bool pLocksOutput;
        private bool pRequiresResponse;

        public bool RequiresResponse
        {
            get { return pRequiresResponse; }
            set { pRequiresResponse = value; }
        }

        /// <summary>
        /// RH is set to NullTCRH so it is never null, and RequiresResponse is false so PulseOutput
        /// moves straight on to the next package.
        /// </summary>
        public cTelnetRequestPackage(ISingleFormattedText vMessage)
        {
            pMessage = vMessage;
            pResponseHandler = new TCResponseHandler(ResponseHandlers.Misc.NullTCRH);
            pRequiresResponse = false;
        }

        /// <summary>
        /// A package whose reply goes to vResponseHandler, so it awaits a response.
        /// </summary>
        public cTelnetRequestPackage(ISingleFormattedText vMessage, TCResponseHandler vResponseHandler)
        {
            pMessage = vMessage;
            pResponseHandler = vResponseHandler;
            pRequiresResponse = true;
        }

        public bool OutputSent
        {
            get { return pOutputSent; }
            set { pOutputSent = value; }
        }

        public bool LocksOutput
        {
            get { return pLocksOutput; }
            set { pLocksOutput = value; }
        }

        public ISingleFormattedText Msg
        {
            get { return pMessage; }
            set { pMessage = value; }
        }

        public TCResponseHandler RH
        {
            get { return pResponseHandler; }
        }

        /// <summary>
        /// Clears only the message, leaving Msg null while the handler and flags remain readable.
        /// </summary>
        public void Dispose()
        {
            pMessage = null;
        }
    }
}
