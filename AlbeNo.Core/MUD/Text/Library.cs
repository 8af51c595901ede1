using System.Net;
using System.Text;

namespace AlbeNo.Core.MUD.Text
{
	/// <summary>
	/// Text helpers. Telnet is byte-based, so strings and bytes convert one byte per character.
	/// </summary>
	public class Library
	{
		public static byte[] ToByteArray( string vText )
		{
			byte[] ret = new byte[ vText.Length ];
			for ( int i = 0; i < vText.Length; i++ ) ret[ i ] = (byte)vText[ i ];
			return ret;
		}

		public static string ToString( byte[] vData )
		{
			StringBuilder ret = new StringBuilder( vData.Length );
			foreach ( byte b in vData ) ret.Append( (char)b );
			return ret.ToString();
		}

		/// <summary>
		/// "address:port", e.g. "127.0.0.1:4000"
		/// </summary>
		public static string IPEndPointToString( IPEndPoint vEndPoint )
		{
			return vEndPoint.Address + ":" + vEndPoint.Port;
		}

		public static string RepeatString( string vText, int vCount )
		{
			return new StringBuilder().Insert( 0, vText, vCount ).ToString();
		}
	}
}
