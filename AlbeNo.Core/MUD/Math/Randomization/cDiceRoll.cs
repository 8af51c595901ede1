using System;

namespace AlbeNo.Core.MUD.Math.Randomization
{
	/// <summary>
	/// A roll of dice plus a bonus: cDiceRoll(8, 1, 7) is one eight-sided die plus 7, 8 to 15.
	/// </summary>
	public class cDiceRoll
	{
		private static Random pvRandom = new Random();

		private int pvSides;
		private int pvCount;
		private int pvBonus;

		public cDiceRoll( int vSides, int vCount, int vBonus )
		{
			pvSides = vSides;
			pvCount = vCount;
			pvBonus = vBonus;
		}

		public int GenerateValue()
		{
			int ret = pvBonus;
			lock ( pvRandom )
				for ( int i = 0; i < pvCount; i++ ) ret += pvRandom.Next( 1, pvSides + 1 );
			return ret;
		}
	}
}
