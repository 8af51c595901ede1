/*
 * Handles each reply during character creation. Every handler takes one line from the descriptor's
 * input queue, stores what it can in the character being built, and pushes the packages to run
 * next; a bad answer pushes its prompt again.
 */
using System;
using AlbeNo.Server.Network.TelnetClient;
using AlbeNo.Core.MUD.Text;
using AlbeNo.Core.MUD.Entities.PC;

namespace AlbeNo.Server.Player.Creation.TelnetClient
{
	/// <summary>
	/// Summary description for Handlers.
	/// </summary>
	public class Handlers
	{
		public Handlers()
		{
		}

		public static void ProcessPassword1(cTCDescriptor d)
		{
			string svInput = (string) d.InputQueue.Dequeue();
			d.CharacterInCreation.Password = svInput.Trim();
		}

		public static void ProcessGender(cTCDescriptor d)
		{
			string svInput = (string) d.InputQueue.Dequeue();

			string svChoice = svInput.Trim().ToLower();
			// Only the first letter counts, so "Male" and "boy" both give Male and "girl" gives
			// Female; empty input becomes a space and falls to the invalid case.
			char cGenChar = svChoice.Length > 0 ? svChoice[0] : ' ';

			if (cGenChar == 'm' || cGenChar == 'b')
			{
				d.CharacterInCreation.Gender = eGender.Male;
				d.SendString(Messages.ValidGenderMsg_Male());
			}
			else if (cGenChar == 'f' || cGenChar == 'g')
			{
				d.CharacterInCreation.Gender = eGender.Female;
				d.SendString(Messages.ValidGenderMsg_Female());
			}
			else if (cGenChar == 'n')
			{
				d.CharacterInCreation.Gender = eGender.Neuter;
				d.SendString(Messages.ValidGenderMsg_Neuter());
			}
			else
			{
				// The prompt is pushed again, so the question repeats until a valid letter comes.
				d.TRPStack.Push(Packages.GenderPromptPackage);
				d.SendString(Messages.InvalidGenderMessage());
			}
		}

		public static void ProcessPassword2(cTCDescriptor d)
		{
			string svInput = (string) d.InputQueue.Dequeue();

			// The first password was stored trimmed, so trimming the reply makes the two compare
			// alike.
			if (	d.CharacterInCreation.Password.Trim() ==
				svInput.Trim() )
			{

				d.TRPStack.Push(
					new cTelnetRequestPackage(
					new cPlainTextBuilder(
					Messages.PasswordVerificationMatch())));
			}
			else
			{
				// On a mismatch both prompts are queued again, behind the mismatch message, which
				// is pushed last so it is shown first.
				d.TRPStack.Push(Packages.GetPassword2Package);
				d.TRPStack.Push(Packages.GetPassword1Package);
				d.TRPStack.Push(
					new cTelnetRequestPackage(
					new cPlainTextBuilder(
					Messages.PasswordVerificationMismatch())));
			}
		}

		public static void StatRollMenuHandler(cTCDescriptor d)
		{
			string svInput = (string)d.InputQueue.Dequeue();
			AlbeNo.Core.MUD.Entities.Common.ICharacter player = d.CharacterInCreation;
			string svCommand = svInput.Trim().ToLower();

			if (svCommand.Trim() == "")
			{
				d.TRPStack.Push(Packages.StatRollMenuPackage(d));
				return;
			}
			else if (svCommand.StartsWith("accept"))
			{
				// Accepting pushes nothing, so creation goes on with whatever was pushed before
				// the stat menu.
				return;
			}
			else if (svCommand.StartsWith("reroll") || svCommand.StartsWith("roll"))
			{
				Actions.RollStats(d);

				d.TRPStack.Push(Packages.StatRollMenuPackage(d));
			}
			else if (svCommand.StartsWith("help"))
			{
				// strip off "help"
				svCommand = svCommand.Remove(0, 4);
				// "help race elf" becomes " race elf", which LookupHelp trims. The help is pushed
				// after the menu prompt, so the help shows first and the prompt follows.
				d.TRPStack.Push(Packages.StatRollMenuPromptPackage);
				d.TRPStack.Push(Packages.DoHelp(svCommand));
			}
			else
			{
				d.TRPStack.Push(Packages.StatRollMenuPromptPackage);
			}
		}
	}
}
