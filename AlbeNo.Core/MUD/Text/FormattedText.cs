namespace AlbeNo.Core.MUD.Text
{
	/// <summary>
	/// A piece of text ready to be sent to a client
	/// </summary>
	public interface ISingleFormattedText
	{
		string Text { get; }
	}

	/// <summary>
	/// Plain text, sent as it is
	/// </summary>
	public class cPlainTextBuilder : ISingleFormattedText
	{
		private string pvText;

		public cPlainTextBuilder( string vText ) { pvText = vText; }

		public string Text { get { return pvText; } }
	}
}
