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
                    d.TRPStack.Push(RequestPackages.Logon.GetPassword);
                }
				else
				{
					d.CharacterInCreation = new AlbeNo.Core.MUD.Entities.PC.cPlayerCharacter();
					d.CharacterInCreation.SetName(svInput.Trim());
					d.TRPStack.Push(Packages.StatRollMenuPackage(d));
					d.TRPStack.Push(Packages.GenderPromptPackage);
			
					d.TRPStack.Push(Packages.GetPassword2Package);
					d.TRPStack.Push(Packages.GetPassword1Package); 
				}
			}

			public static void ProcessPassword(cTCDescriptor d)
			{
				string svInput = (string) d.InputQueue.Dequeue();
            }
		}

		public class Misc
		{
			public static void AbsorbInput(cTCDescriptor d)
			{
				string svInput = (string) d.InputQueue.Dequeue();
			}

			public static void NullTCRH(cTCDescriptor d)
			{
			}
		}
	}
}
