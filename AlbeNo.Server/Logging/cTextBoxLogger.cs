using System;
using System.Collections;
using System.Windows.Forms;

namespace AlbeNo.Server.Logging
{
    /// <summary>
    /// Summary description for cTextBoxLogger.
    /// </summary>
    public class cTextBoxLogger : IPlainTextLogger
    {
        private TextBox pTextBox;

        public cTextBoxLogger(TextBox vTextBox)
        {
            pTextBox=vTextBox;
            // The handle is made now, on the text box's own thread: until it exists the text box
            // cannot tell that another thread's writes need Invoke.
            if (pTextBox != null) { System.IntPtr handle = pTextBox.Handle; }
        }

        void IPlainTextLogger.Write(string vLogString)
        {
            // A logger whose text box is gone or was never supplied silently drops output.
            if( (pTextBox != null) && (pTextBox.IsDisposed == false))
            {
                // Another thread's text is written on the text box's own thread, while it waits.
                if (pTextBox.InvokeRequired) { pTextBox.Invoke(new Action<string>(((IPlainTextLogger)this).Write), vLogString); return; }
                pTextBox.Text = pTextBox.Text + vLogString;
            }
        }

        void IPlainTextLogger.WriteLine(string vLogString)
        {
            if( (pTextBox == null) || pTextBox.IsDisposed)
                return;
            if (pTextBox.InvokeRequired) { pTextBox.Invoke(new Action<string>(((IPlainTextLogger)this).WriteLine), vLogString); return; }
            // The whole Lines array is copied and reassigned on each line, so cost grows with the
            // length of the log.
            ArrayList o=new ArrayList();
            o.AddRange(pTextBox.Lines);
            o.Add(vLogString);
            pTextBox.Lines = (string[])o.ToArray(typeof(string));
        }
    }
}
