using AlbeNo.Core.MUD.Entities.Common;

namespace AlbeNo.Core.MUD.Interaction.Affects.Types.Character
{
	/// <summary>
	/// The character attributes an affect can change
	/// </summary>
	public enum eAffectableAttributes
	{
		cAT_STR,
		cAT_INT,
		cAT_WIS,
		cAT_DEX,
		cAT_CON,
		cAT_CHA,
		cAT_LCK
	}

	/// <summary>
	/// An affect on one of a character's attributes
	/// </summary>
	public class cCharacterAttributeAffect
	{
		/// <summary>
		/// Changes the base stat for good: with vAdd the value is added to it, else it becomes the
		/// value. vSource names what caused the affect.
		/// </summary>
		public static void ApplyPermanentAffect( ICharacter vCharacter, string vSource, eAffectableAttributes vAttribute, int vValue, bool vAdd )
		{
			switch ( vAttribute )
			{
				case eAffectableAttributes.cAT_STR: vCharacter.baseStr = ( vAdd ? vCharacter.baseStr : 0 ) + vValue; break;
				case eAffectableAttributes.cAT_INT: vCharacter.baseInt = ( vAdd ? vCharacter.baseInt : 0 ) + vValue; break;
				case eAffectableAttributes.cAT_WIS: vCharacter.baseWis = ( vAdd ? vCharacter.baseWis : 0 ) + vValue; break;
				case eAffectableAttributes.cAT_DEX: vCharacter.baseDex = ( vAdd ? vCharacter.baseDex : 0 ) + vValue; break;
				case eAffectableAttributes.cAT_CON: vCharacter.baseCon = ( vAdd ? vCharacter.baseCon : 0 ) + vValue; break;
				case eAffectableAttributes.cAT_CHA: vCharacter.baseCha = ( vAdd ? vCharacter.baseCha : 0 ) + vValue; break;
				case eAffectableAttributes.cAT_LCK: vCharacter.baseLck = ( vAdd ? vCharacter.baseLck : 0 ) + vValue; break;
			}
		}
	}
}
