using System.Collections.Generic;
using AlbeNo.Core.MUD.Entities.Common;

namespace AlbeNo.Core.MUD.Entities.PC
{
	/// <summary>
	/// The genders a player can choose at creation
	/// </summary>
	public enum eGender { Male, Female, Neuter }

	/// <summary>
	/// A player's character. Its public fields are what a player file holds, as XML.
	/// </summary>
	public class cPlayerCharacter : ICharacter
	{
		private string pvName = "";

		public string Name { get { return pvName; } set { pvName = value; } }
		public void SetName( string vName ) { pvName = vName; }

		public string Password { get; set; }
		public eGender Gender { get; set; }

		public int baseStr { get; set; }
		public int baseInt { get; set; }
		public int baseWis { get; set; }
		public int baseDex { get; set; }
		public int baseCon { get; set; }
		public int baseCha { get; set; }
		public int baseLck { get; set; }
	}

	/// <summary>
	/// A list of player characters
	/// </summary>
	public class cPlayerCharacterList : List<cPlayerCharacter>
	{
	}
}
