/*
 * Passes log text straight to whatever TextWriter it was given, such as a console or file writer;
 * WriteLine adds the writer's line terminator.
 */
using System.IO;

namespace AlbeNo.Server.Logging
{
    /// <summary>
    /// Summary description for cPlainTextLogger.
    /// </summary>
    public class cPlainTextLogger : IPlainTextLogger
    {
        private TextWriter pTextWriter;

        public cPlainTextLogger(TextWriter vTextWriter)
        {
            pTextWriter=vTextWriter;
        }

        void IPlainTextLogger.Write(string vLogString)
        {
            pTextWriter.Write(vLogString);
        }

        void IPlainTextLogger.WriteLine(string vLogString)
        {
            pTextWriter.WriteLine(vLogString);
        }
    }
}
