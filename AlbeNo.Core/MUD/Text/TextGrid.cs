using System.Collections;
using System.Text.RegularExpressions;

namespace AlbeNo.Core.MUD.Text
{
	/// <summary>
	/// Wraps a text into lines no wider than a given width, breaking at white space; a word wider
	/// than the width is cut into pieces of that width.
	/// </summary>
	public class TextGrid
	{
		private string pvText;
		private string pvLineBreak;
		private int pvWidth;

		public TextGrid( string vText, string vLineBreak, int vWidth )
		{
			pvText = vText;
			pvLineBreak = vLineBreak;
			pvWidth = vWidth;
		}

		/// <summary>
		/// The lines joined by the line break; white space at a line's end is dropped.
		/// </summary>
		public string WrappedText
		{
			get
			{
				ArrayList lines = new ArrayList();
				string line = "";

				foreach ( Match m in Regex.Matches( pvText, @"\S+|\s+" ) )
				{
					string word = m.Value;
					if ( word.Trim() == "" ) { if ( line != "" ) line += word; continue; }

					if ( ( line + word ).Length > pvWidth && line != "" ) { lines.Add( line.TrimEnd() ); line = ""; }
					for ( ; word.Length > pvWidth; word = word.Substring( pvWidth ) ) lines.Add( word.Substring( 0, pvWidth ) );
					line += word;
				}
				if ( line != "" ) lines.Add( line.TrimEnd() );

				return string.Join( pvLineBreak, (string[])lines.ToArray( typeof( string ) ) );
			}
		}
	}
}
