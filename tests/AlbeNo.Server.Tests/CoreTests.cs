/*
 * Unit tests for core helpers that run without a server. They check that cDictionaryList is
 * ordered and case-insensitive, how TextGrid wraps text, that Library converts text one byte per
 * character, how race lookup matches names, the range of a cDiceRoll, and how permanent attribute
 * affects change a cPlayerCharacter.
 */
using System.Linq;
using System.Net;
using AlbeNo.Core.Misc;
using AlbeNo.Core.MUD.Entities.Common;
using AlbeNo.Core.MUD.Entities.PC;
using AlbeNo.Core.MUD.Interaction.Affects.Types.Character;
using AlbeNo.Core.MUD.Math.Randomization;
using AlbeNo.Core.MUD.Text;
using Xunit;

namespace AlbeNo.Server.Tests
{
	public class CoreTests
	{
		[Fact]
		public void DictionaryKeysAreTrimmedCaseInsensitiveAndKeepInsertionOrder()
		{
			cDictionaryList d = new cDictionaryList();
			d.Add("NetworkSystem", 1);
			d.Add("LoggingSystem", 2);
			Assert.True(d.ContainsKey(" networksystem "));
			Assert.Equal(2, d.GetByKey("LOGGINGSYSTEM"));
			Assert.Null(d.GetByKey("PlayerSystem"));
			Assert.Equal(new[] { "NetworkSystem", "LoggingSystem" }, d.Keys.Cast<string>());
			// A key that differs only by case and a trailing space counts as a duplicate, so Add
			// throws.
			Assert.Throws<System.ArgumentException>(() => d.Add("loggingsystem ", 3));
			d.Remove(" LoggingSystem");
			Assert.Equal(1, d.Count);
		}

		[Fact]
		public void TextGridWrapsAtWhiteSpaceWithinTheWidthAndCutsLongerWords()
		{
			// At width 14, leading and trailing whitespace is dropped, and "Human \t  \t Elf" is
			// exactly 14 characters, so it stays on one line while adding "Dwarf" would overflow;
			// "|" marks each break.
			string wrapped = new TextGrid(" \t Human \t  \t Elf \t  \t Dwarf \t  \t Halfling \t ", "|", 14).WrappedText;
			Assert.Equal("Human \t  \t Elf|Dwarf|Halfling", wrapped);
			Assert.Equal("abcd|efgh|ij k", new TextGrid("abcdefghij k", "|", 4).WrappedText);
		}

		[Fact]
		public void BytesAndTextConvertOneByteACharacter()
		{
			string text = "a\u00e9\n\r";
			// The 0xe9 byte shows each character maps to a single byte with no multi-byte
			// encoding, and the round trip restores the string.
			Assert.Equal(new byte[] { 97, 0xe9, 10, 13 }, Library.ToByteArray(text));
			Assert.Equal(text, Library.ToString(Library.ToByteArray(text)));
			Assert.Equal("127.0.0.1:4000", Library.IPEndPointToString(new IPEndPoint(IPAddress.Loopback, 4000)));
			Assert.Equal("---", Library.RepeatString("-", 3));
		}

		[Fact]
		public void RaceLookupIgnoresCaseAndMissesUnknownRaces()
		{
			Assert.Equal("Elf", DefaultRaces.RacesVisibleAtCreation.GetMatchTo(new cRaceRef("eLF")).Name);
			Assert.Null(DefaultRaces.RacesVisibleAtCreation.GetMatchTo(new cRaceRef("Orc")));
		}

		[Fact]
		public void StatRollGivesEveryValueFromEightToFifteen()
		{
			// The test expects this roll to yield exactly the eight values 8 through 15, each of
			// which is expected to appear at least once in 2000 draws.
			cDiceRoll roll = new cDiceRoll(8, 1, 7);
			int[] values = Enumerable.Range(0, 2000).Select(i => roll.GenerateValue()).Distinct().OrderBy(v => v).ToArray();
			Assert.Equal(Enumerable.Range(8, 8), values);
		}

		[Fact]
		public void PermanentAffectSetsOrAddsToTheBaseStat()
		{
			cPlayerCharacter pc = new cPlayerCharacter();
			// With false the value replaces the base stat, so applying 12 twice leaves 12; with
			// true it adds, so 3 then 4 gives 7, and untouched stats stay 0.
			cCharacterAttributeAffect.ApplyPermanentAffect(pc, "test", eAffectableAttributes.cAT_WIS, 12, false);
			cCharacterAttributeAffect.ApplyPermanentAffect(pc, "test", eAffectableAttributes.cAT_WIS, 12, false);
			Assert.Equal(12, pc.baseWis);
			cCharacterAttributeAffect.ApplyPermanentAffect(pc, "test", eAffectableAttributes.cAT_LCK, 3, true);
			cCharacterAttributeAffect.ApplyPermanentAffect(pc, "test", eAffectableAttributes.cAT_LCK, 4, true);
			Assert.Equal(7, pc.baseLck);
			Assert.Equal(0, pc.baseStr);
		}
	}
}
