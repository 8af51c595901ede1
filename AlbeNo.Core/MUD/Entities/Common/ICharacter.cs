namespace AlbeNo.Core.MUD.Entities.Common
{
	/// <summary>
	/// A character, with its name and its seven base stats
	/// </summary>
	public interface ICharacter
	{
		string Name { get; }

		int baseStr { get; set; }
		int baseInt { get; set; }
		int baseWis { get; set; }
		int baseDex { get; set; }
		int baseCon { get; set; }
		int baseCha { get; set; }
		int baseLck { get; set; }
	}
}
