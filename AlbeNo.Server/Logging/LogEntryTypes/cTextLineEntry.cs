namespace AlbeNo.Server.Logging.LogEntryTypes
{
    /// <summary>
    /// Just a line with a message on it
    /// </summary>
    public class cTextLineEntry : cLogEntryBase
    {
        /// <summary>
        /// Sets the entry text property to vText
        /// </summary>
        /// <param name="vText">Text and stuff</param>
        public cTextLineEntry(string vText)
        {
            // Text is stored untrimmed and with no timestamp; the logging system writes it as the
            // bare line, so an empty string gives a blank separator line.
            this.pvEntryText = vText;
        }
    }
}
