namespace AlbeNo.Core.Network
{
	/// <summary>
	/// A network address; only named so far.
	/// </summary>
	public class URL
	{
	}
}
