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
        }

        void IPlainTextLogger.Write(string vLogString)
        {
            // A logger whose text box is gone or was never supplied silently drops output.
            if( (pTextBox != null) && (pTextBox.IsDisposed == false))
            {
                pTextBox.Text = pTextBox.Text + vLogString;
            }
        }

        void IPlainTextLogger.WriteLine(string vLogString)
        {
            if( (pTextBox == null) || pTextBox.IsDisposed)
                return;
            // The whole Lines array is copied and reassigned on each line, so cost grows with the
            // length of the log.
            ArrayList o=new ArrayList();
            o.AddRange(pTextBox.Lines);
            o.Add(vLogString);
            pTextBox.Lines = (string[])o.ToArray(typeof(string));
        }
    }
}
