using System;
using System.Collections.Generic;

namespace AlbeNo.Core.MUD.Entities.Common
{
	/// <summary>
	/// Names a race
	/// </summary>
	public class cRaceRef
	{
		public string Name;

		public cRaceRef( string vName ) { Name = vName; }
	}

	/// <summary>
	/// An age in years, as a race's average
	/// </summary>
	public class cAge
	{
		public int AvgVal;
	}

	/// <summary>
	/// A race: its lifespan, and for each of the seven stats its minimum, maximum and bonus
	/// </summary>
	public class cRace : cRaceRef
	{
		public cAge MaxAge = new cAge();
		public int minStr, minInt, minWis, minDex, minCon, minCha, minLck;
		public int maxStr, maxInt, maxWis, maxDex, maxCon, maxCha, maxLck;
		public int modStr, modInt, modWis, modDex, modCon, modCha, modLck;
		public string CreationDescription;

		/// <summary>
		/// Each array gives the stats in the order Str, Int, Wis, Dex, Con, Cha, Lck.
		/// </summary>
		public cRace( string vName, int vAvgAge, int[] vMin, int[] vMax, int[] vMod, string vCreationDescription ) : base( vName )
		{
			MaxAge.AvgVal = vAvgAge;
			minStr = vMin[ 0 ]; minInt = vMin[ 1 ]; minWis = vMin[ 2 ]; minDex = vMin[ 3 ]; minCon = vMin[ 4 ]; minCha = vMin[ 5 ]; minLck = vMin[ 6 ];
			maxStr = vMax[ 0 ]; maxInt = vMax[ 1 ]; maxWis = vMax[ 2 ]; maxDex = vMax[ 3 ]; maxCon = vMax[ 4 ]; maxCha = vMax[ 5 ]; maxLck = vMax[ 6 ];
			modStr = vMod[ 0 ]; modInt = vMod[ 1 ]; modWis = vMod[ 2 ]; modDex = vMod[ 3 ]; modCon = vMod[ 4 ]; modCha = vMod[ 5 ]; modLck = vMod[ 6 ];
			CreationDescription = vCreationDescription;
		}
	}

	/// <summary>
	/// A list of races; iterating it gives each race, which is its own cRaceRef.
	/// </summary>
	public class cRaceList : List<cRace>
	{
		/// <summary>
		/// The race of the referenced name, trimmed and compared case-insensitively, or null.
		/// </summary>
		public cRace GetMatchTo( cRaceRef vRef )
		{
			return Find( r => string.Equals( r.Name, vRef.Name.Trim(), StringComparison.OrdinalIgnoreCase ) );
		}
	}

	/// <summary>
	/// The races the game starts with
	/// </summary>
	public class DefaultRaces
	{
		public static readonly cRaceList RacesVisibleAtCreation = new cRaceList
		{
			new cRace( "Human", 80, new[] { 8, 8, 8, 8, 8, 8, 8 }, new[] { 18, 18, 18, 18, 18, 18, 18 }, new[] { 0, 0, 0, 0, 0, 0, 0 },
				"Humans are the most common race, adaptable and with no great strength or weakness.\n\r" ),
			new cRace( "Elf", 400, new[] { 6, 10, 10, 10, 6, 8, 8 }, new[] { 16, 20, 20, 20, 16, 18, 18 }, new[] { -1, 1, 1, 1, -1, 0, 0 },
				"Elves are long-lived, quick and wise, but frail.\n\r" ),
			new cRace( "Dwarf", 250, new[] { 10, 8, 8, 6, 10, 6, 8 }, new[] { 20, 18, 18, 16, 20, 16, 18 }, new[] { 1, 0, 0, -1, 1, -1, 0 },
				"Dwarves are stout and hardy, slow on their feet and short of charm.\n\r" ),
			new cRace( "Halfling", 120, new[] { 6, 8, 8, 10, 8, 8, 10 }, new[] { 16, 18, 18, 20, 18, 18, 20 }, new[] { -1, 0, 0, 1, 0, 0, 1 },
				"Halflings are small, nimble and lucky.\n\r" ),
		};
	}
}
