/*
 * Keeps a registry of subsystem references keyed by name. Initialize fills it from the machine
 * registry, then adds the logging, network and player built-ins. Each added reference has its
 * load, unload and status events hooked, so the manager re-raises them through its own events with
 * the reference as sender. Loading only creates an instance. The static array helpers then
 * initialize, start, pulse, stop and dispose instances, and each of them reads SR.Subsystem, so
 * every reference passed to them must already be loaded. Unloading disposes the instance and
 * clears it from its reference.
 */
using System;
using Microsoft.Win32;
using System.Collections;

namespace AlbeNo.Server.SubsystemManagement
{
	/// <summary>
	/// The Subsystem Manager manages all the loadable subsystems for the server app.
	/// </summary>
	public sealed class cSubsystemManager
	{
        /// <summary>
        /// Registered references, each keyed by the reference's Name at the moment it was added.
        /// </summary>
        private cSubsystemReferenceDictionary pvSD;
        /// <summary>
        /// Host passed to Initialize; the instance InitializeSubsystems hands it to every
        /// subsystem, so it stays null until Initialize has run.
        /// </summary>
        private IServerApp pvHost;

		/// <summary>
		/// Default constructor
		/// </summary>
		public cSubsystemManager()
        {
            this.pvSD = new cSubsystemReferenceDictionary();
		}


        /// <summary>
        /// Only names that cSubsystemSource.IsHardCoded accepts are instantiated; any other name,
        /// like an unregistered one, yields null. The instance returned is always a fresh one, not
        /// one already held by a reference.
        /// </summary>
        private IServerSubsystem GenerateSubsystemInstance(string vSubsystemName)
        {
            if (!this.pvSD.Contains(vSubsystemName.Trim().ToLower()))
                return null;
            else if (cSubsystemSource.IsHardCoded(vSubsystemName))
                return cSubsystemSource.FromHardCoding(vSubsystemName).GenerateSubsystemInstance();
            else
                return null; // SHOULD NEVER HAPPEN!

        }


        /// <summary>
        /// Must be called immediately after the cSubsystemManager instance is created, to initialize the 
        /// Subsystem Manager and Load the subsystem config block, and save the configs into the Server Configs.
        /// </summary>
        public void Initialize(IServerApp vHost)
        {
            this.pvHost = vHost;

		    RegistryKey softwareKey;
		   RegistryKey productKey;
		   RegistryKey versionKey;
		   RegistryKey configurationKey;
		   RegistryKey managerKey;
		   RegistryKey listKey;

			// CreateSubKey opens each key or creates it when missing, so the first run builds the
			// empty chain under HKEY_LOCAL_MACHINE and the loop below finds no values; opening
			// with write access needs rights to that hive.
			softwareKey = Registry.LocalMachine.CreateSubKey("Software");
		    productKey =  softwareKey.CreateSubKey(AssInfo.AssembyName);
		    versionKey = productKey.CreateSubKey(AssInfo.AssemblyVersion.ToString(3)); // e.g "0.2.1" - major, minor, patch - we don't need the release number or further granularity!
		    configurationKey = versionKey.CreateSubKey("Configuration");

		    // Load the Subsystem Manager Keys

		    managerKey = configurationKey.CreateSubKey("SubsystemManager");

		    listKey = managerKey.CreateSubKey("List");

		    // Load them all and instanciate:

		    for(int i = 0; i < listKey.ValueCount; i++){
				string value_name;

			    // Each value is one subsystem: the value name becomes the reference name and the
			    // value data, cast to string and parsed by FromString, becomes its source, so a
			    // non-string value throws InvalidCastException.
			    value_name = listKey.GetValueNames()[i];

			    this.AddSubsystem(new cSubsystemReference(value_name, (string)listKey.GetValue(value_name)));
            }

            // Keys are closed innermost first, and only after the loop has finished reading
            // listKey.
            foreach (RegistryKey aKey in new RegistryKey[] { listKey, managerKey, configurationKey, versionKey, productKey, softwareKey })
                aKey.Close();

            // Add in the built-in subsystems

            if (!this.pvSD.Contains("LoggingSystem"))
                this.AddSubsystem(Logging.cLoggingSystem.GenerateStaticReference());

            // Like LoggingSystem above, each built-in is added only when its name is absent, so a
            // registry entry with that name takes the place of the hard-coded reference.
            if (!this.pvSD.Contains("NetworkSystem"))
                this.AddSubsystem(Network.cNetworkSystem.GenerateStaticReference());

            if (!this.pvSD.Contains("PlayerSystem"))
                this.AddSubsystem(Player.cPlayerSystem.GenerateStaticReference());
        }




        /// <summary>
        /// No duplicate check is made here, so what a repeated name does is left to the
        /// dictionary's Add. The three hooks are attached after the reference is stored, and
        /// OnSubsystemAdd is raised last with the reference as sender and null args.
        /// </summary>
        public void AddSubsystem(cSubsystemReference vSR)
        {
            this.pvSD.Add(vSR);

            vSR.OnSubsystemLoad += new EventHandler(this.pehOnSubsystemLoad);
            vSR.OnSubsystemUnload += new EventHandler(this.pehOnSubsystemUnload);
            vSR.OnSubsystemStatusChange += new EventHandler(this.pehOnSubsystemStatusChange);

            if (this.OnSubsystemAdd != null)
                this.OnSubsystemAdd(vSR, null);
        }

        /// <summary>
        /// The subsystem is neither unloaded nor disposed, so a loaded instance stays alive on the
        /// removed reference.
        /// </summary>
        public void RemoveSubsystem(string vSubsystemName)
        {
            cSubsystemReference SR = this.pvSD.GetByKey(vSubsystemName);

            // Removing a freshly created delegate works because delegates compare equal when
            // target and method match, so these lines undo the hooks AddSubsystem attached.
            SR.OnSubsystemLoad -= new EventHandler(this.pehOnSubsystemLoad);
            SR.OnSubsystemUnload -= new EventHandler(this.pehOnSubsystemUnload);
            SR.OnSubsystemStatusChange -= new EventHandler(this.pehOnSubsystemStatusChange);

            // Removes by SR.Name, which the reference may have refreshed from its loaded instance,
            // rather than by the string passed in.
            this.pvSD.Remove(SR.Name);

            if (this.OnSubsystemRemove != null)
                this.OnSubsystemRemove(SR, null);
        }

        public void RemoveSubsystem(cSubsystemReference vSR)
        {
            // Any reference with the same name removes the registered one, even when vSR is a
            // different object.
            this.RemoveSubsystem(vSR.Name);
        }

        public cSubsystemReference GetSubsystem(string vSubsystemName)
        {
            return this.pvSD.GetByKey(vSubsystemName);
        }

        public int SubsystemCount
        {
            get
            {
                return this.pvSD.Count;
            }
        }

        public cSubsystemReference this[string vSubsystemName]
        {
            get
            {
                return this.pvSD[vSubsystemName];
            }
        }

        public cSubsystemReference this[int vSubsystemIndex]
        {
            get
            {
                return this.pvSD[vSubsystemIndex];
            }
        }

        /// <summary>
        /// A null reference counts as not loaded, so the instance overload below also answers false
        /// for a name GetByKey returns null for.
        /// </summary>
        public static bool IsSubsystemLoaded(cSubsystemReference vSubsystemRef)
        {
            if (vSubsystemRef != null && vSubsystemRef.Subsystem != null)
                return true;
            else
                return false;
        }

        public bool IsSubsystemLoaded(string vSubsystemName)
        {
            return IsSubsystemLoaded(this.pvSD.GetByKey(vSubsystemName));
        }

        /// <summary>
        /// Throws NotSupportedException for an unregistered name. Loading creates the instance but
        /// neither initializes nor starts it.
        /// </summary>
        public void LoadSubsystem(string vSubsystemName)
        {
            cSubsystemReference SR = this.pvSD.GetByKey(vSubsystemName);
 
            if(SR == null)
                throw new NotSupportedException("Subsystem \"" + vSubsystemName + "\" was not found in the Subsystem Manager, and thus cannot be loaded into active memory. It must first be loaded from disk, or compiled, etc., before this command can be executed on it."); // no source-reference was deserialized (never found) from the registry yet, and none was specified in a load-command.

            LoadSubsystem(SR); // if this fails, just let it bubble up
        }

        /// <summary>
        /// Otherwise Load builds the instance from the reference's source and raises its load
        /// event, which AddSubsystem's hook relays as OnSubsystemLoad.
        /// </summary>
        public static void LoadSubsystem(cSubsystemReference SF)
        {
            if (IsSubsystemLoaded(SF)) // don't bother - it's already loaded!
                return;

            string SubsystemName = SF.Name;

            SF.Load(); // if this fails, just let it bubble up

            // Only a null Subsystem after loading raises the error.
            if (SF.Subsystem == null)
                throw new Exception("Subsystem \"" + SubsystemName + "\" was not instanciated successfully. Verify that the source is identified properly, and that any scipts are compiled successfully, and that the source contains a class supporting the IServerSubsystem interface.");
        }


        /// <summary>
        /// An unregistered or already unloaded name returns quietly, whereas the static overload
        /// throws for an unloaded reference.
        /// </summary>
        public void UnloadSubsystem(string vSubsystemName)
        {
            if (this.IsSubsystemLoaded(vSubsystemName) == false)
                return; // already unloaded...

            cSubsystemReference SF = this.pvSD.GetByKey(vSubsystemName);

            UnloadSubsystem(SF);
        }

        public static void UnloadSubsystem(cSubsystemReference SF)
        {
            string SubsystemName = SF.Name;

            if (SF.Subsystem == null)
                throw new Exception("Subsystem \"" + SubsystemName + "\" is not loaded, and therefore cannot be unloaded.");

            // Disposing comes before clearing, so status changes raised during disposal still
            // reach the reference. Clearing goes through the Subsystem setter, which unhooks the
            // status handler, but unlike cSubsystemReference.Unload it raises no unload event.
            SF.Subsystem.Dispose();

            SF.Subsystem = null;
        }

        /// <summary>
        /// Compares trimmed, lower-cased names, so "PlayerSystem " finds "playersystem". Returns
        /// null when no loaded reference matches.
        /// </summary>
        public IServerSubsystem GetLoadedSubsystem(string vSubsystemName)
        {
            foreach (cSubsystemReference SR in this.LoadedSubsystems)
                if (SR.Name.Trim().ToLower() == vSubsystemName.Trim().ToLower())
                    return SR.Subsystem;

            return null;
        }

        /// <summary>
        /// Each read builds a new snapshot array in the order the dictionary enumerates its keys;
        /// NonloadedSubsystems and AllSubsystems below work the same way.
        /// </summary>
        public cSubsystemReference[] LoadedSubsystems
        {
            get
            {
                ArrayList LSS = new ArrayList();


                foreach (string K in this.pvSD.Keys)
                    if (this.IsSubsystemLoaded(K))
                        LSS.Add(this.pvSD.GetByKey(K));


                return (cSubsystemReference[])LSS.ToArray(typeof(cSubsystemReference));
            }
        }


        public cSubsystemReference[] NonloadedSubsystems
        {
            get
            {
                ArrayList NLSS = new ArrayList();


                foreach (string K in this.pvSD.Keys)
                    if (this.IsSubsystemLoaded(K) == false)
                        NLSS.Add(this.pvSD.GetByKey(K));


                return (cSubsystemReference[])NLSS.ToArray(typeof(cSubsystemReference));
            }
        }


        public cSubsystemReference[] AllSubsystems
        {
            get
            {
                ArrayList NLSS = new ArrayList();

                foreach (string K in this.pvSD.Keys)
                    NLSS.Add(this.pvSD.GetByKey(K));

                return (cSubsystemReference[])NLSS.ToArray(typeof(cSubsystemReference));
            }
        }







        /// <summary>
        /// Copies the first dimension element by element with a cast, so the array must be
        /// one-dimensional and hold only cSubsystemReference items, or GetValue or the cast throws.
        /// </summary>
        public cSubsystemReference[] ToSubsystemReferenceArray(Array CAr)
        {
            cSubsystemReference[] pRet;
            int A;
            int L;

            L = CAr.GetLength(0);

            pRet = new cSubsystemReference[L];

            for (A = 0; A < L; A++)
            {
                pRet[A] = (cSubsystemReference)(CAr.GetValue(A));
            }

            return pRet;
        }

        /// <summary>
        /// The same copy for an object array: an element that isn't a cSubsystemReference throws
        /// InvalidCastException, and null elements stay null.
        /// </summary>
        public cSubsystemReference[] ToSubsystemReferenceArray(object[] CAr)
        {
            cSubsystemReference[] pRet;
            int A;
            int L;

            L = CAr.GetLength(0);

            pRet = new cSubsystemReference[L];

            for (A = 0; A < L; A++)
            {
                pRet[A] = (cSubsystemReference)(CAr.GetValue(A));
            }

            return pRet;
        }

        /// <summary>
        /// Replaces each element in place with the registered reference of that name, so the
        /// caller's array is changed and the same array is returned.
        /// </summary>
        public cSubsystemReference[] UpdateSubsystemReferences(cSubsystemReference[] vSRA)
        {
            for (int A = 0; A < vSRA.GetLength(0); A++)
                vSRA[A] = this.UpdateSubsystemReference(vSRA[A]);

            return vSRA;
        }

        /// <summary>
        /// Merges the source and subsystem of the given reference with the registered reference of the same name,
        /// and returns the registered reference.  An unknown reference is returned unchanged.
        /// </summary>
        public cSubsystemReference UpdateSubsystemReference(cSubsystemReference vSR)
        {
            // Values are copied only where one side is null, so neither side's existing source or
            // instance is overwritten. Example: vSR holds a source and no instance while the
            // registered one holds an instance and no source; afterwards both hold both. The
            // setters throw NotSupportedException if a copied value carries another name.
            cSubsystemReference pSR;
            if (this.pvSD.Contains(vSR.Name))
            {
                // resolve and update..
                
                // "live" reference to this subsystem
                pSR = this.pvSD.GetByKey(vSR.Name);

                // Update the source regardless of whether the subsystem is loaded or not
                if (vSR.Source == null && pSR.Source != null)
                    vSR.Source = pSR.Source;
                if (vSR.Source != null && pSR.Source == null)
                    pSR.Source = vSR.Source;

                if (vSR.Subsystem == null && pSR.Subsystem != null)
                {
                    vSR.Subsystem = pSR.Subsystem;

                }

                if (vSR.Subsystem != null && pSR.Subsystem == null)
                {
                    pSR.Subsystem = vSR.Subsystem;
                }

                // The registered object is returned, not vSR, so callers end up sharing the
                // manager's reference.
                return pSR;
            }
            else // we don't know it yet, so just return
                pSR = vSR;

            return pSR;
        }

        /// <summary>
        /// Runs in array order with no status check; a failure partway leaves the earlier entries
        /// started.
        /// </summary>
        public static void StartSubsystems(cSubsystemReference[] vSRA)
        {
            foreach (cSubsystemReference SR in vSRA)
                SR.Subsystem.Start();
        }

        public static void DisposeSubsystems(cSubsystemReference[] vSRA)
        {
            foreach (cSubsystemReference SR in vSRA)
                SR.Subsystem.Dispose();
        }

        public static void StopSubsystems(cSubsystemReference[] vSRA)
        {
            foreach (cSubsystemReference SR in vSRA)
                SR.Subsystem.Stop();
        }

		public static void PulseSubsystems(cSubsystemReference[] vSRA, DateTime PulseTime, TimeSpan ElapsedTime)
		{
		    foreach(cSubsystemReference SR in vSRA)
		        SR.Subsystem.Pulse(PulseTime, ElapsedTime);
		}

        public void InitializeSubsystems(cSubsystemReference[] vSRA)
        {
            InitializeSubsystems(vSRA, this.pvHost);
        }

        /// <summary>
        /// Every instance gets the same host; InitializeSubsystems(vSRA) supplies the one stored by
        /// Initialize.
        /// </summary>
        public static void InitializeSubsystems(cSubsystemReference[] vSRA, IServerApp vHost)
        {
            foreach (cSubsystemReference SR in vSRA)
                SR.Subsystem.Initialize(vHost);
        }

        /// <summary>
        /// Already loaded entries are skipped; a failed load throws and ends the loop, leaving the
        /// later entries unloaded.
        /// </summary>
        public static void LoadSubsystems(cSubsystemReference[] vSRA)
        {
            foreach (cSubsystemReference SR in vSRA)
                if(IsSubsystemLoaded(SR) == false)
                    LoadSubsystem(SR);
        }

        /// <summary>
        /// Only loaded entries are unloaded, so unlike the static UnloadSubsystem this never throws
        /// for an unloaded one.
        /// </summary>
        public static void UnloadSubsystems(cSubsystemReference[] vSRA)
        {
            foreach (cSubsystemReference SR in vSRA)
                if (IsSubsystemLoaded(SR))
                    UnloadSubsystem(SR);
        }

        public static cSubsystemReference[] SubsystemsWithStatus(cSubsystemReference[] vSubsystemList, eServerSubsystemStatus vTestStatus)
        {
            cSubsystemReference[] RList;
            ArrayList Ret = new ArrayList();

            RList = vSubsystemList;

            for (int i = 0; i < RList.GetLength(0); i++ )
            {

                if (!RList[i].IsLoaded) // subsystem not loaded - skip it, since this method has no means to load a subsystem, and you can't get status-info from an unloaded subsystem!
                    continue;
 
                if (RList[i].Subsystem.Status == vTestStatus)
                    Ret.Add(RList[i]);                
            }


            return (cSubsystemReference[])Ret.ToArray(typeof(cSubsystemReference));
        }

        /// <summary>
        /// Unlike SubsystemsWithStatus, this makes no loaded check, so every entry must be loaded;
        /// an unloaded one throws when its Status is read.
        /// </summary>
        public static cSubsystemReference[] SubsystemsWithoutStatus(cSubsystemReference[] vSubsystemList, eServerSubsystemStatus vTestStatus)
        {
            cSubsystemReference[] RList;
            ArrayList Ret = new ArrayList();

            RList = vSubsystemList;

            for (int i = 0; i < RList.GetLength(0); i++)
            {
                if(RList[i].Subsystem.Status != vTestStatus)
                    Ret.Add(RList[i]);
            }


            return (cSubsystemReference[])Ret.ToArray(typeof(cSubsystemReference));
        }

        /// <summary>
        /// Appends vSList2 after vSList1 as they are, so a reference in both lists appears twice.
        /// </summary>
        public static cSubsystemReference[] ConcatenateSubsystemLists(cSubsystemReference[] vSList1, cSubsystemReference[] vSList2)
        {
            ArrayList Ret = new ArrayList();

            // do the union

            for (int i = 0; i < vSList1.GetLength(0); i++)
                Ret.Add(vSList1[i]);

            for (int i = 0; i < vSList2.GetLength(0); i++)
                Ret.Add(vSList2[i]);

            return (cSubsystemReference[])Ret.ToArray(typeof(cSubsystemReference));
        }


        /// <summary>
        /// Relayed status changes carry null args and the reference as sender, so listeners read
        /// the new status from the sender's Subsystem.
        /// </summary>
        public event EventHandler OnSubsystemStatusChange;

        public event EventHandler OnSubsystemLoad;

        public event EventHandler OnSubsystemUnload;

        public event EventHandler OnSubsystemAdd;

        public event EventHandler OnSubsystemRemove;


        /// <summary>
        /// Sender and args pass through unchanged, so listeners of the manager's events see the
        /// cSubsystemReference that raised them.
        /// </summary>
        protected void pehOnSubsystemStatusChange(object sender, EventArgs e)
        {
            if (this.OnSubsystemStatusChange != null)
                this.OnSubsystemStatusChange(sender, e);
        }

        /// <summary>
        /// A load hooks status changes again only after unhooking them, so a reference already
        /// hooked in AddSubsystem stays hooked once, and RemoveSubsystem unhooks it.
        /// </summary>
        protected void pehOnSubsystemLoad(object sender, EventArgs e)
        {
            ((cSubsystemReference)sender).OnSubsystemStatusChange -= new EventHandler(this.pehOnSubsystemStatusChange);
            ((cSubsystemReference)sender).OnSubsystemStatusChange += new EventHandler(this.pehOnSubsystemStatusChange);
            if (this.OnSubsystemLoad != null)
                this.OnSubsystemLoad(sender, e);
        }

        protected void pehOnSubsystemUnload(object sender, EventArgs e)
        {
            if (this.OnSubsystemUnload != null)
                this.OnSubsystemUnload(sender, e);
        }


    }


}
