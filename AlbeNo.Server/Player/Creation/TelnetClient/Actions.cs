/*
 * Rolls a new set of base stats for the character being created on a descriptor. Each value is
 * written through the attribute-affect routine in set mode, so it replaces what the character had
 * rather than adding to it.
 */
using AlbeNo.Core;
using AlbeNo.Core.MUD.Math.Randomization;
using AlbeNo.Core.MUD.Entities.PC;
using AlbeNo.Core.MUD.Entities.Common;
using AlbeNo.Core.MUD.Interaction.Affects.Types.Character;

namespace AlbeNo.Server.Player.Creation.TelnetClient
{
	/// <summary>
	/// Summary description for Actions.
	/// </summary>
	public class Actions
	{
		public static void RollStats(AlbeNo.Server.Network.TelnetClient.cTCDescriptor d)
		{
            // This is the character being created, not d.Character, which holds the loaded player
            // at logon.
            AlbeNo.Core.MUD.Entities.Common.ICharacter player = d.CharacterInCreation;

			int asStr = player.baseStr;
			int asInt = player.baseInt;
			int asWis = player.baseWis;
			int asDex = player.baseDex;
			int asCon = player.baseCon;
			int asCha = player.baseCha;
			int asLck = player.baseLck;

			// One eight-sided die plus 7, so every stat lands between 8 and 15; a die showing 3
			// gives 10.
			cDiceRoll statroll = new cDiceRoll(8, 1, 7);

			// Each stat is rolled separately, so a reroll changes all seven.
			asStr = statroll.GenerateValue();
			asInt = statroll.GenerateValue();
			asWis = statroll.GenerateValue();
			asDex = statroll.GenerateValue();
			asCon = statroll.GenerateValue();
			asCha = statroll.GenerateValue();
			asLck = statroll.GenerateValue();

            // With vAdd false the old base value is dropped: a Str of 12 and a roll of 9 leave Str
            // at 9, not 21.
            cCharacterAttributeAffect.ApplyPermanentAffect(player, "Player Creation", 
                eAffectableAttributes.cAT_STR, asStr, false);
            cCharacterAttributeAffect.ApplyPermanentAffect(player, "Player Creation",
                eAffectableAttributes.cAT_INT, asInt, false);
            cCharacterAttributeAffect.ApplyPermanentAffect(player, "Player Creation",
                eAffectableAttributes.cAT_WIS, asWis, false);
            cCharacterAttributeAffect.ApplyPermanentAffect(player, "Player Creation",
                eAffectableAttributes.cAT_DEX, asDex, false);
            cCharacterAttributeAffect.ApplyPermanentAffect(player, "Player Creation",
                eAffectableAttributes.cAT_CON, asCon, false);
            cCharacterAttributeAffect.ApplyPermanentAffect(player, "Player Creation",
                eAffectableAttributes.cAT_CHA, asCha, false);
            cCharacterAttributeAffect.ApplyPermanentAffect(player, "Player Creation",
                eAffectableAttributes.cAT_LCK, asLck, false);
		}
	}
}
