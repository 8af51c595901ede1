/*
 * Builds the telnet request packages for the new-player creation dialogue: each member composes
 * the text to send, wraps it in a cPlainTextBuilder, and usually pairs it with the Handlers method
 * that will process the player's reply. Each getter or method builds a fresh package on every
 * call. The password packages lead to ProcessPassword1 and ProcessPassword2, and the gender
 * package leads to ProcessGender. The stat-roll menu, its short re-prompt and the creation notice
 * all route the next line to StatRollMenuHandler, while the help package carries no handler.
 */
using AlbeNo.Core.MUD.Text;
using AlbeNo.Server.Network.TelnetClient;

namespace AlbeNo.Server.Player.Creation.TelnetClient
{
	public class Packages
	{
		public static cTelnetRequestPackage GetPassword1Package
		{
			get
			{
				string asText = "";
				asText = asText + Messages.Password1Prompt();

				return new cTelnetRequestPackage(
					new AlbeNo.Core.MUD.Text.cPlainTextBuilder(asText),
					new Server.Network.TelnetClient.TCResponseHandler(Handlers.ProcessPassword1));
			}
		}

		public static cTelnetRequestPackage GetPassword2Package
		{
			get
			{
				string asText = "";
				asText = asText + Messages.Password2Prompt();

				return new cTelnetRequestPackage(
					new AlbeNo.Core.MUD.Text.cPlainTextBuilder(asText),
					new Server.Network.TelnetClient.TCResponseHandler(Handlers.ProcessPassword2));
			}
		}

		public static cTelnetRequestPackage GenderPromptPackage
		{
			get
			{
				string asText = "";
				asText = asText + Messages.GenderPrompt();

				return new cTelnetRequestPackage(
					new AlbeNo.Core.MUD.Text.cPlainTextBuilder(asText),
					new TCResponseHandler(Handlers.ProcessGender));
			}
		}

		/// <summary>
		/// Full stat-rolling menu: an introduction, then the score sheet that
		/// Messages.ScoreSheetForStatRoll builds from descriptor d, then the ACCEPT, REROLL and
		/// HELP choices, ending in the same prompt that StatRollMenuPromptPackage sends alone.
		/// </summary>
		public static cTelnetRequestPackage StatRollMenuPackage(AlbeNo.Server.Network.TelnetClient.cTCDescriptor d)
		{
			string asText = "";

			asText = asText + "\n\r";
			asText = asText + "Character's revolve around attributes. From how how much damage you can take,\n\r";
			asText = asText + "to how strong you are, these physical measurements of your mind and body are\n\r";
			asText = asText + "essential to nearly everything you will do.\n\r";
			asText = asText + "\n\r";

			asText = asText + Messages.ScoreSheetForStatRoll(d);
			asText = asText + "\n\r";

			asText = asText + "At this point you can:\n\r";
			asText = asText + "\t - \"ACCEPT\" these stats as they are\n\r";
			asText = asText + "\t - \"REROLL\" your stats\n\r";
			asText = asText + "\t - Lookup \"HELP\" on stats, races, classes, etc.\n\r";
			asText = asText + "\n\r";

			asText = asText + "(Stat Rolling Menu)> ";
			
			return new cTelnetRequestPackage(
				new AlbeNo.Core.MUD.Text.cPlainTextBuilder(asText),
				new TCResponseHandler(Handlers.StatRollMenuHandler));
		}

		/// <summary>
		/// Only the prompt, with the same handler, so the menu can be asked again without repeating
		/// all of its text.
		/// </summary>
		public static cTelnetRequestPackage StatRollMenuPromptPackage
		{
			get
			{
				string asText = "";
				asText = asText + "(Stat Rolling Menu)> ";
			
				return new cTelnetRequestPackage(
					new AlbeNo.Core.MUD.Text.cPlainTextBuilder(asText),
					new TCResponseHandler(Handlers.StatRollMenuHandler));
			}
		}

		/// <summary>
		/// Built without a response handler, so it only shows the help text for vTopicName followed
		/// by a line break.
		/// </summary>
		public static cTelnetRequestPackage DoHelp(string vTopicName)
		{
			string asText = "";
			asText = asText + Messages.LookupHelp(vTopicName);
			asText = asText + "\n\r";

			return new cTelnetRequestPackage(
				new AlbeNo.Core.MUD.Text.cPlainTextBuilder(asText));
		}

		/// <summary>
		/// The notice has no menu text of its own, yet its handler is StatRollMenuHandler, so the
		/// next line the player types goes to the stat-roll menu.
		/// </summary>
		public static cTelnetRequestPackage BeginCreationNotification
		{
			get
			{
				return new cTelnetRequestPackage(
					new AlbeNo.Core.MUD.Text.cPlainTextBuilder(
					Messages.PlayerDoesntExist_PresumeCreation()),
					new TCResponseHandler(Handlers.StatRollMenuHandler));
			}
		}
	}
}
