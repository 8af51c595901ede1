/*
 * Handles logon replies by taking one line from the descriptor's input queue and choosing which
 * request packages come next. A known name leads to the password check, and an unknown one starts
 * character creation.
 */
using System;
using AlbeNo.Server.Player.Creation.TelnetClient;

namespace AlbeNo.Server.Network.TelnetClient
{
	public class ResponseHandlers
	{
		public ResponseHandlers()
		{
		}

		public class Logon
		{
			public static void ProcessPlayerName(cTCDescriptor d)
			{
				string svInput	= (string) d.InputQueue.Dequeue();
				bool	bExists	= false;

				bExists = d.ParentServer.PlayerSystem.PlayerExists(svInput);

				if(bExists)
                {
                    d.Character = d.ParentServer.PlayerSystem.GetPlayer(svInput);
                    d.TRPStack.Push(RequestPackages.Logon.GetPassword);
                }
				else
				{
					d.CharacterInCreation = new AlbeNo.Core.MUD.Entities.PC.cPlayerCharacter();
					d.CharacterInCreation.SetName(svInput.Trim());
					// The packages are pushed in reverse of the order they run, the last pushed
					// running first: password, its confirmation, gender, then the stat menu.
					d.TRPStack.Push(Packages.StatRollMenuPackage(d));
					d.TRPStack.Push(Packages.GenderPromptPackage);
			
					d.TRPStack.Push(Packages.GetPassword2Package);
					d.TRPStack.Push(Packages.GetPassword1Package); 
				}
			}

			/// <summary>
			/// The right password logs the descriptor's player on; a wrong one asks again.
			/// </summary>
			public static void ProcessPassword(cTCDescriptor d)
			{
				string svInput = (string) d.InputQueue.Dequeue();
				AlbeNo.Core.MUD.Entities.PC.cPlayerCharacter player = (AlbeNo.Core.MUD.Entities.PC.cPlayerCharacter) d.Character;

				// Both sides are trimmed, so spaces typed around the password do not matter; a
				// player who is already loaded is not added a second time.
				if (player.Password.Trim() != svInput.Trim())
					d.TRPStack.Push(RequestPackages.Logon.GetPassword);
				else if (!d.ParentServer.PlayerSystem.PlayerIsLoaded(player.Name))
					d.ParentServer.PlayerSystem.LoadedPlayers.Add(player);
            }
		}

		public class Misc
		{
			public static void AbsorbInput(cTCDescriptor d)
			{
				d.InputQueue.Dequeue();
			}

			/// <summary>
			/// Takes no action and leaves the reply in the queue.
			/// </summary>
			public static void NullTCRH(cTCDescriptor d)
			{
			}
		}
	}
}
