/*
 * Builds the texts sent during creation: fixed prompts and replies, a score sheet of the rolled
 * stats, and the creation help. LookupHelp reads the topic left after "help" and passes "race
 * <name>" on to LookupRaceHelp. LookupRaceHelp returns an empty string for an unknown race, which
 * LookupHelp turns into a not-found message. Every line ends in "\n\r", and most texts start with
 * one.
 */
using System;
using AlbeNo.Core.MUD.Text;
using AlbeNo.Server.Network.TelnetClient;
using AlbeNo.Core.MUD.Entities.Common;
using AlbeNo.Core.MUD.Entities.PC;

namespace AlbeNo.Server.Player.Creation.TelnetClient
{
	/// <summary>
	/// Summary description for Messages.
	/// </summary>
	public class Messages
	{
		public static string PlayerDoesntExist_PresumeCreation()
		{
			string asText = "";

			asText = asText + "\n\r";
			asText = asText + "No player by that name exists. It is presume you would like to create one, then.\n\r";
			asText = asText + "\n\r";

			return asText;
		}

		/// <summary>
		/// Ends without a line break, so the answer is typed on the prompt's line.
		/// </summary>
		public static string GenderPrompt()
		{
			string asText = "";

			asText = asText + "\n\r";
			asText = asText + "Please select a gender - (M)ale, (F)emale, or (N)euter: ";

			return asText;
		}

		public static string InvalidGenderMessage()
		{
			string asText = "";

			asText = asText + "\n\r";
			asText = asText + "That was not a valid gender selection!\n\r";
			asText = asText + "Please type MALE, FEMALE, or NEUTER, or M, F, or N.\n\r";

			return asText;
		}

		public static string ValidGenderMsg_Male()
		{
			string asText = "";

			asText = asText + "\n\r";
			asText = asText + "Congratulations! Your gender is set to *MALE*, as in, you are a *BOY*.\n\r";

			return asText;
		}

		public static string ValidGenderMsg_Female()
		{
			string asText = "";

			asText = asText + "\n\r";
			asText = asText + "Congratulations! Your gender is set to *FEMALE*, as in, you are a *GIRL*.\n\r";

			return asText;
		}

		public static string ValidGenderMsg_Neuter()
		{
			string asText = "";

			asText = asText + "\n\r";
			asText = asText + "Thats disgusting! We hope you can roleplay a genderless person. Few could...\n\r";

			return asText;
		}

		public static string Password1Prompt()
		{
			string asText = "";

			asText = asText + "\n\r";
			asText = asText + "Please please enter the password that will\n\r";
			asText = asText + "be used to access your character:   ";

			return asText;
		}
		
		public static string Password2Prompt()
		{
			string asText = "";

			asText = asText + "\n\r";
			asText = asText + "Please re-enter your password (which you\n\r";
			asText = asText + "have already entered) to verify it: ";

			return asText;
		}

		public static string PasswordVerificationMatch()
		{
			string asText = "";

			asText = asText + "\n\r";
			asText = asText + "Yay! Both of the passwords you entered matched!\n\r";

			return asText;
		}
		
		public static string PasswordVerificationMismatch()
		{
			string asText = "";

			asText = asText + "\n\r";
			asText = asText + "Ack! The passwords you entered did not match!!! You will need to re-enter BOTH.\n\r";

			return asText;
		}

		/// <summary>
		/// Shows the name underlined by the same number of dashes ("Ann" over "---"), then the
		/// seven base stats in the order Str, Int, Wis, Dex, Con, Cha, Lck.
		/// </summary>
		public static string ScoreSheetForStatRoll(AlbeNo.Server.Network.TelnetClient.cTCDescriptor d)
		{
			// the player being created
			AlbeNo.Core.MUD.Entities.Common.ICharacter player = d.CharacterInCreation;

			int asStr = player.baseStr;
			int asInt = player.baseInt;
			int asWis = player.baseWis;
			int asDex = player.baseDex;
			int asCon = player.baseCon;
			int asCha = player.baseCha;
			int asLck = player.baseLck;

			string asText = "";
			asText = asText + "\t" + player.Name + "\n\r";
			asText = asText + "\t" + AlbeNo.Core.MUD.Text.Library.RepeatString("-",player.Name.Length) + "\n\r";
			asText = asText + "\t\tStrength     : (Str) : " + asStr.ToString() + "\n\r";
			asText = asText + "\t\tIntelligence : (Int) : " + asInt.ToString() + "\n\r";
			asText = asText + "\t\tWisdom       : (Wis) : " + asWis.ToString() + "\n\r";
			asText = asText + "\t\tDexterity    : (Dex) : " + asDex.ToString() + "\n\r";
			asText = asText + "\t\tConstitution : (Con) : " + asCon.ToString() + "\n\r";
			asText = asText + "\t\tCharisma     : (Cha) : " + asCha.ToString() + "\n\r";
			asText = asText + "\t\tLuck         : (Lck) : " + asLck.ToString() + "\n\r";

			return asText;
		}

        public static string LookupRaceHelp(string vRaceName)
        {
            // GetMatchTo trims the name and ignores case, so " elf" and "ELF" both find the Elf
            // entry.
            cRace race = DefaultRaces.RacesVisibleAtCreation.GetMatchTo(
                new cRaceRef(vRaceName));

            // LookupHelp treats the empty string as a race that was not found.
            if (race == null) return "";

            string str = "";

            // The quoted name and its line break are right-aligned in ten columns: "\"Elf\"\n\r"
            // is seven characters, so three spaces come before it.
            str += String.Format("Race Name:        {0,10}",'"' + race.Name + "\"\n\r");
            // An average of 80 is padded to ten columns, so eight spaces come before it.
            str += String.Format("Average Lifespan: {0,10} years\n\r", race.MaxAge.AvgVal);
            str += String.Format("\n\r");
            str += String.Format("              \tMinimums  \tMaximums  \tBonuses\n\r");
            str += String.Format("              \t--------  \t--------  \t-------\n\r");
            // Each value is left-aligned in six columns between tabs: the Elf Strength row reads
            // 6, 16 and -1.
            str += String.Format("Strength:     \t{0,-6}    \t{1,-6}    \t{2,-6}\n\r", race.minStr, race.maxStr, race.modStr);
            str += String.Format("Intelligence: \t{0,-6}    \t{1,-6}    \t{2,-6}\n\r", race.minInt, race.maxInt, race.modInt);
            str += String.Format("Wisdom:       \t{0,-6}    \t{1,-6}    \t{2,-6}\n\r", race.minWis, race.maxWis, race.modWis);
            str += String.Format("Dexterity:    \t{0,-6}    \t{1,-6}    \t{2,-6}\n\r", race.minDex, race.maxDex, race.modDex);
            str += String.Format("Constitution: \t{0,-6}    \t{1,-6}    \t{2,-6}\n\r", race.minCon, race.maxCon, race.modCon);
            str += String.Format("Charisma:     \t{0,-6}    \t{1,-6}    \t{2,-6}\n\r", race.minCha, race.maxCha, race.modCha);
            str += String.Format("Luck:         \t{0,-6}    \t{1,-6}    \t{2,-6}\n\r", race.minLck, race.maxLck, race.modLck);
            str += String.Format("\n\r");
            
            if (race.CreationDescription != null &&
                race.CreationDescription.Length != 0)
                str += String.Format("{0}", race.CreationDescription);

            // The default descriptions already end in "\n\r"; one is added only when the
            // description is missing or ends in something else.
            if (!str.EndsWith("\n\r")) str += "\n\r";
            
            return str;
        }

        public static string LookupHelp(string vTopicName)
        {
            #region build a local topics splitted up linear list

            // From the stat menu the topic arrives with "help" cut off, such as " race elf";
            // trimmed and split on single spaces, it gives "race" and "elf".
            string str = vTopicName.Trim(); // rem spaces around it
            string[] topics = str.Split(' ');

            #endregion

            string ret = "";

            // "race elf" matches here, and Remove(0, 5) cuts off "race " to leave "elf"; the
            // lookup runs twice, once to test for an empty result and once to return it.
            if (vTopicName.Trim().ToLower().StartsWith("race "))
            {
                if (Messages.LookupRaceHelp(
                    vTopicName.Trim().Remove(0,5)) == "") return
                        "The race, as specified, was not found, or is not\n\r" +
                        " available or visible at this time.\n\r";
                else return Messages.LookupRaceHelp(
                    vTopicName.Trim().Remove(0,5));
            }
            else if (
                vTopicName.Trim().ToLower().EndsWith("race") &&
                topics.GetLength(0) == 1)
            {
                // Reached by a single word ending in "race", such as "race" itself; once trimmed,
                // "race" cannot match the "race " test above.
                return "To look up help on a race, you must specify a race.\n\r" +
                    " Example: \tHELP RACE HUMAN\n\r";
            }
            else if (vTopicName.Trim().ToLower().EndsWith("races"))
            {
                string raceNames = "";

                ret = "These are the character races available: \n\r\n\r";

                // Goes through the visible races, each one a cRaceRef, and wraps each name as " \t
                // Name \t ".
                foreach (cRaceRef race in 
                             DefaultRaces.RacesVisibleAtCreation)
                    raceNames += " \t " + race.Name + " \t ";

                // TextGrid breaks at white space, which here includes the tabs, and drops white
                // space at the start of a line, so the four names fit on one line of under 80
                // characters that starts with "Human".
                ret += new AlbeNo.Core.MUD.Text.TextGrid(
                    raceNames, "\n\r", 80).WrappedText.TrimEnd();

                ret += "\n\r";
                return ret;
            }
            else if (topics.GetLength(0) > 0 && str.Length > 0)
            {
                // Any other topic that is not empty ends up here.
                return "Help topic not found, or not available during creation.\n\r";
            }
            else
            {
            // A plain "help" leaves an empty topic: splitting "" gives one empty element, so the
            // test above fails on length and the topic list is shown.
            ret = "\n\r" +
                "You are currently in Player Creation, and have accessed the limited\n\r" +
                "internal help system for Player Creation.\n\r" +
                "\n\r" +
                "HELP SYNTAX: \tHELP <topic-name>\n\r" +
                "\n\r" +
                "Topics:\n\r" +
                "\t\tHELP races             \n\r" +
                "\t\tHELP race <race-name>  \n\r" +
                "\t\tHELP classes           \n\r" +
                "\t\tHELP class <class-name>\n\r" +
                "\t\tHELP stats             \n\r" +
                "\t\tHELP stat <stat-name>  \n\r" +
                "\n\r";
                return ret;
            }
        }



	}
}
