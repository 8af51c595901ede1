using System;
using System.Collections;
using System.IO;
using System.Xml.Serialization;
using AlbeNo.Server.Network.TelnetClient;
using AlbeNo.Server.SubsystemManagement;

namespace AlbeNo.Server.Player
{
    /// <summary>
    /// The Player System Management class
    /// </summary>
    public class cPlayerSystem : cServerSubsystemBase
    {

        /// <summary>
        /// These lists stay null until pmInitialize runs, so LoadedPlayers, PlayersInCreation,
        /// PlayersConnected, PlayerIsLoaded and pmStop need the subsystem initialized first.
        /// </summary>
        private Core.MUD.Entities.PC.cPlayerCharacterList pLoadedPlayers;
		private Core.MUD.Entities.PC.cPlayerCharacterList pPlayersInCreation;
		private Core.MUD.Entities.PC.cPlayerCharacterList pPlayersConnected;
		
		/// <summary>
		/// Fully loaded player characters - can be in-game, or linkdead, or in netdeath, etc.
		/// </summary>
		/// <remarks>If the character is not in this list, nothing is loaded.  Even if in character creation, or if not logged on and linkdead or netdead (link-lost).</remarks>
		public Core.MUD.Entities.PC.cPlayerCharacterList LoadedPlayers
		{
			get
			{
				return this.pLoadedPlayers;
			}
		}

		/// <summary>
		/// A character currently being created by a connected &amp; logged-on person, via any connection method (Telnet, etc.)
		/// </summary>
		public Core.MUD.Entities.PC.cPlayerCharacterList PlayersInCreation
		{
			get
			{
				return this.pPlayersInCreation;
			}
		}

		/// <summary>
		/// Any character whichever time of record that is eventually being brought online by a connection.  
		/// </summary>
		/// <remarks>In Character-creation, that's it; you're in creation, and you're connected &amp; logged on.</remarks>
		public Core.MUD.Entities.PC.cPlayerCharacterList PlayersConnected
		{
			get
			{
				return this.pPlayersConnected;
			}
		}








        public cPlayerSystem()
        {
            this.pmRegisterStatusChange(eServerSubsystemStatus.Uninitialized);
        }

		private string pWorkingPath = "";

		public string WorkingPath
		{
			get
			{
				// Falls back to the server working path plus "Players\\" when no path is set or
				// the set folder does not exist on disk; the setter stores any value without
				// checking it.
				if (this.pWorkingPath == "" || Directory.Exists(this.pWorkingPath) == false) // use server working-path if the player-system working path doesn't exist                        
					return this.ParentServer.WorkingPath + "Players" + Path.DirectorySeparatorChar; // append \Players to the server path
				
				
				return this.pWorkingPath;
				
			}
			set
			{
				this.pWorkingPath = value;
			}
		}




		/// <summary>
		/// Returns a reference to the Server App instance that owns this Subsystem.
		/// </summary>
		/// <remarks>This property is null if the Subsystem hasn't been initialized yet.</remarks>
		public IServerApp ParentServer{
			get{
				return this.pvHost;
			}
		}



		/// <summary>
		/// Matching trims and lower-cases both sides, so "Bob " and "bob" count as the same loaded
		/// player.
		/// </summary>
		public bool PlayerIsLoaded(string vPlayerName)
		{
			bool pLoaded = false;

			foreach(Core.MUD.Entities.PC.cPlayerCharacter N in this.pLoadedPlayers)
				if(N.Name.Trim().ToLower()== vPlayerName.Trim().ToLower()){
					pLoaded = true;
					break;
				}			
		
			return pLoaded;
		}

		/// <summary>
		/// True if the name is either in memory or has a player file; a loaded player counts even
		/// with no file on disk.
		/// </summary>
		public bool PlayerExists(string vPlayerName)
		{
			if(this.PlayerIsLoaded(vPlayerName) || this.PfileExists(vPlayerName))
				return true;

			return false;
		}


		/// <summary>
		/// Returns true if someone is currently creating that player.
		/// </summary>
		public bool PlayerIsBeingCreated(string vPlayerName)
		{
			bool pBeingCreated = false;

			// Descriptors with no character in creation are skipped before the name is read.
			foreach(cTCDescriptor N in this.pvHost.NetworkSystem.ActiveDescriptors)
				if(N.CharacterInCreation != null && N.CharacterInCreation.Name.Trim().ToLower()== vPlayerName.Trim().ToLower()){
					pBeingCreated = true;
					break;
				}			
		
			return pBeingCreated;
		}

		public bool PfileExists(string vPlayerName)
		{
            return File.Exists(this.GeneratePfileName(vPlayerName, true));
		}

		/// <summary>
		/// The loaded player of that name, else the one its player file holds.
		/// </summary>
		public Core.MUD.Entities.PC.cPlayerCharacter GetPlayer(string vPlayerName)
		{
			Core.MUD.Entities.PC.cPlayerCharacter pLoaded = this.pLoadedPlayers.Find(N => N.Name.Trim().ToLower() == vPlayerName.Trim().ToLower());
			if (pLoaded != null)
				return pLoaded;

			using (FileStream pPfile = File.OpenRead(this.GeneratePfileName(vPlayerName, true)))
				return (Core.MUD.Entities.PC.cPlayerCharacter)new XmlSerializer(typeof(Core.MUD.Entities.PC.cPlayerCharacter)).Deserialize(pPfile);
		}

		/// <summary>
		/// With vIncludePath the working path goes first, e.g. "Bob" gives WorkingPath +
		/// "Bob.AlbeNo.Pfile.XML"; without it only the file name is returned.
		/// </summary>
		public string GeneratePfileName(string vPlayerName, bool vIncludePath)
        {
            string pPfileName = "";
            if (vIncludePath)
                pPfileName += this.WorkingPath;

                // The name is only trimmed, not lower-cased, so the file name keeps the casing
                // passed in.
                pPfileName = pPfileName + vPlayerName.Trim() + ".AlbeNo.Pfile.XML";
            
			return pPfileName;
		}


        /// <summary>
        /// Returns a subsystem reference for the player system subsystem
        /// </summary>
        /// <returns>A cSubsystemReference suitable for supplying to the Subsystem Manager for automatic subsystem initialization.</returns>
        public static cSubsystemReference GenerateStaticReference()
        {
            cSubsystemSource P = cSubsystemSource.FromHardCoding("PlayerSystem");
			cSubsystemReference pPSR = new cSubsystemReference("PlayerSystem", P);

			return pPSR;
		}


		#region "ServerSubsystemBase Members"

		/// <remarks>This is the "PlayerSystem" subsystem</remarks>
		protected override cSubsystemReference[] ppSubsystemDependencies
		{
            get
            {
                // The logging and network subsystems are listed as dependencies of this one.
                ArrayList DLR = new ArrayList();

                DLR.Add(Logging.cLoggingSystem.GenerateStaticReference());
                DLR.Add(Network.cNetworkSystem.GenerateStaticReference());

                return (cSubsystemReference[])DLR.ToArray(typeof(cSubsystemReference));
			}
		}


		protected override cSubsystemReference pmCreateReference()
		{
			// The reference wraps this live instance under the same hard-coded name used by
			// GenerateStaticReference.
			cSubsystemSource P = cSubsystemSource.FromHardCoding(this.pmGetName());
			cSubsystemReference pPSR = new cSubsystemReference(this, P);

			return pPSR;
		}






		protected override void pmPulse(System.DateTime PulseTime, System.TimeSpan ElapsedTime)
		{
		}


		protected override void pmDispose()
		{
			this.pmRegisterStatusChange(eServerSubsystemStatus.Disposing);

			this.pmRegisterStatusChange(eServerSubsystemStatus.Disposed);
		}		




		protected override string pmGetName()
		{
            return "PlayerSystem";
		}


		protected override void pmInitialize()
		{
			this.pmRegisterStatusChange(eServerSubsystemStatus.Initializing);

            this.pLoadedPlayers = new Core.MUD.Entities.PC.cPlayerCharacterList();
            // Starts with zero players loaded.
            this.pLoadedPlayers.Clear(); // start with ZERO players loaded
            this.pPlayersInCreation = new Core.MUD.Entities.PC.cPlayerCharacterList();
            this.pPlayersConnected = new Core.MUD.Entities.PC.cPlayerCharacterList();

		   this.pmRegisterStatusChange(eServerSubsystemStatus.Initialized);
		}
		



		protected override void pmStart()
		{
		    this.pmRegisterStatusChange(eServerSubsystemStatus.Starting);
  
            this.pmRegisterStatusChange(eServerSubsystemStatus.Running);
		}



		protected override void pmStop()
		{
		    this.pmRegisterStatusChange(eServerSubsystemStatus.Stopping);

            // Every player in memory is dropped on stop; a later start does not reload them.
            this.pLoadedPlayers.Clear(); // unload all the players currently in memory

            this.pmRegisterStatusChange(eServerSubsystemStatus.Stopped);
		}

		protected override string ppShortName
		{
			get
			{
	            return "PLAYER";
			}
		}

		#endregion // ServerSubsystemBase




    }
}
