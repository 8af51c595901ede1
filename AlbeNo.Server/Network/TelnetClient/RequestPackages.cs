/*
 * Builds the logon prompts as packages, each pairing the text sent to the client with the handler
 * called when it replies: the name prompt goes to ProcessPlayerName and the password prompt to
 * ProcessPassword. Each read of a property builds a new package.
 */
using System;

namespace AlbeNo.Server.Network.TelnetClient
{
	public class RequestPackages
	{
		public RequestPackages()
		{
		}

		public class Logon
		{
			public static cTelnetRequestPackage GetPlayerName
			{
				get
				{
                    // Three assembly names feed the banner: the core library's, the one given by
                    // the AssInfo reached from this namespace, and the entry assembly's.
                    System.Reflection.AssemblyName cAssCoreMUD = AlbeNo.Core.AssInfo.ThisAssembly.GetName();	// AlbeNo.Core.MUD
                    System.Reflection.AssemblyName cAssSvrMUD = AssInfo.ThisAssembly.GetName();	// AlbeNo.Server.MUD
                    System.Reflection.AssemblyName cAssMainMUD = System.Reflection.Assembly.GetEntryAssembly().GetName();	// AlbeNo
                    string svMainMudVersion = "";
                    string svSvrMudVersion = "";
                    string svCoreMudVersion = "";

                    svMainMudVersion = cAssMainMUD.Name + " \t\t" + cAssMainMUD.Version.ToString(4);
                    svSvrMudVersion = cAssSvrMUD.Name + " \t\t\t" + cAssSvrMUD.Version.ToString(4);
                    svCoreMudVersion = cAssCoreMUD.Name + " \t\t\t\t" + cAssCoreMUD.Version.ToString(4);
                    
					// Every line ends in "\n\r", the line break used throughout these texts.
					string asText = "";
					asText = asText + "Welcome to...\n\r";
					asText = asText + "                                                                        \n\r";
					asText = asText + "                             +-------------------+\n\r";
					asText = asText + "                             | C l e x u s M U D |\n\r";
					asText = asText + "                             +-------------------+\n\r";
					asText = asText + "                                                                        \n\r";
					asText = asText + "                                                                        \n\r";
					asText = asText + "\t" + svMainMudVersion + "\n\r";
					asText = asText + "\t" + svSvrMudVersion + "\n\r";
					asText = asText + "\t" + svCoreMudVersion + "\n\r";
					asText = asText + "\t\t\t                                                             \n\r";
					asText = asText + "                                                                        \n\r";
					asText = asText + "Coded by Quillfox (Jane Sample)                                         \n\r";
					asText = asText + "                                                                        \n\r";
					asText = asText + "                                                                        \n\r";
					asText = asText + "                                                                        \n\r";
					// The last line has no line break, so the answer is typed on the prompt's own
					// line.
					asText = asText + "Please enter your player name to begin: ";

					return new cTelnetRequestPackage(
						new AlbeNo.Core.MUD.Text.cPlainTextBuilder(asText), 
						new TCResponseHandler(ResponseHandlers.Logon.ProcessPlayerName));
				}
			}

			public static cTelnetRequestPackage GetPassword
			{
				get
				{
					string asText = "";
					// Starts with a line break and ends without one, so the answer is typed on the
					// prompt's line.
					asText = asText + "\n\rTo verify your identity, please enter your password: ";

					return new cTelnetRequestPackage(
						new AlbeNo.Core.MUD.Text.cPlainTextBuilder(asText), new TCResponseHandler(ResponseHandlers.Logon.ProcessPassword));
				}
			}
		}
	}
}
