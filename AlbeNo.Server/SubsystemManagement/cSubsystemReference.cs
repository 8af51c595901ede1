/*
 * Ties a subsystem name to an optional source that can build an instance, and to the optional
 * loaded instance itself. Load generates the instance from the source, raises the load event and
 * subscribes to the instance's status changes. Unload disposes the instance, unsubscribes, clears
 * it and raises the unload event. Each status change of the instance is re-raised as
 * OnSubsystemStatusChange with this reference as sender and null args. The Source and Subsystem
 * setters accept null or a value whose name matches this reference's name, ignoring case and
 * surrounding spaces.
 */
using System;

namespace AlbeNo.Server.SubsystemManagement
{
	public class cSubsystemReference
	{
		string pvName;

		cSubsystemSource pvSource;

		IServerSubsystem pvSubsystem;


        #region Event Implementations

        /// <summary>
        /// Private backing events; the public add/remove accessors below forward to them, so only
        /// this class can raise them.
        /// </summary>
        private event EventHandler peOnSubsystemLoad;

        private event EventHandler peOnSubsystemUnload;

        private event EventHandler peOnSubsystemStatusChange;

        #endregion // Event Implementations



        #region Event Public Interfaces

        public event EventHandler OnSubsystemLoad
        {
            add
            {
                this.peOnSubsystemLoad += value;
            }
            remove
            {
                this.peOnSubsystemLoad -= value;
            }
        }

        public event EventHandler OnSubsystemUnload
        {
            add
            {
                this.peOnSubsystemUnload += value;
            }
            remove
            {
                this.peOnSubsystemUnload -= value;
            }
        }

        public event EventHandler OnSubsystemStatusChange
        {
            add
            {
                this.peOnSubsystemStatusChange += value;
            }
            remove
            {
                this.peOnSubsystemStatusChange -= value;
            }
        }

        #endregion // Event Public Interfaces



        #region Constructor variants
        /// <summary>
        /// The source text is parsed by cSubsystemSource.FromString.
        /// </summary>
        public cSubsystemReference(string vName, string vSource)
        {
            this.pvName = vName;
            this.pvSource = cSubsystemSource.FromString(vSource);
            this.pvSubsystem = null; // not loaded until explicitly loaded!
        }

        public cSubsystemReference(string vName, cSubsystemSource vSource)
        {
            this.pvName = vName;
            this.pvSource = vSource;
            this.pvSubsystem = null;
        }

        public cSubsystemReference(string vName)
        {
            this.pvName = vName;
            this.pvSource = null;
            this.pvSubsystem = null;
        }

        /// <summary>
        /// The name comes from the instance. The field is assigned directly, so no status handler
        /// is attached here, and with no source the reference isn't loadable.
        /// </summary>
        public cSubsystemReference(IServerSubsystem vSubsystemRef)
        {
            this.pvName = vSubsystemRef.Name;
            this.pvSource = null;
            this.pvSubsystem = vSubsystemRef;
        }

        public cSubsystemReference(IServerSubsystem vSubsystemRef, cSubsystemSource vSource)
        {
            this.pvName = vSubsystemRef.Name;
            this.pvSubsystem = vSubsystemRef;
            this.pvSource = vSource;
        }

        #endregion // Constructor variants

        public string Name
        {
            get
            {
                // When a loaded instance's name differs beyond case and spacing, the stored name
                // is replaced by it. Load assigns the field without the setter's name check, so a
                // mismatched generated instance renames the reference here, while a dictionary
                // entry added earlier keeps its old key.
                if (this.pvSubsystem != null && this.pvName.Trim().ToLower() != this.pvSubsystem.Name.Trim().ToLower())
                    this.pvName = this.pvSubsystem.Name;

                return this.pvName;
            }
        }

        public cSubsystemSource Source
        {
            get
            {
                return this.pvSource;
            }
            set
            {
                // The check is made against the stored field rather than Name, ignoring case and
                // surrounding spaces.
                if (value != null && value.SubsystemName.Trim().ToLower() != this.pvName.Trim().ToLower())
                    throw new NotSupportedException("Cannot change the Subsystem-source part of a Subsystem reference to anything but a null reference, or a matching subsystem source!");


                this.pvSource = value;
            }
        }

        public IServerSubsystem Subsystem
        {
            get
            {
                return this.pvSubsystem;
            }
            set
            {
                if (value != null && value.Name.Trim().ToLower() != this.pvName.Trim().ToLower())
                    throw new NotSupportedException("Cannot change the Subsystem-pointer part of a Subsystem reference to anything but a null reference, or a matching subsystem!");


                // Example: setting the same instance again neither unhooks nor rehooks; swapping A
                // for B unhooks A and hooks B; setting null only unhooks.
                bool isnewdisp = false;
                // Clearing or replacing the subsystem first unhooks the old instance's status events.
                if (value != this.pvSubsystem && this.pvSubsystem != null)
                    this.pvSubsystem.OnStatusChange -= new ServerSubsystemStatusChangeHandler(this.pmOnSubsystemStatusChange);


                if (value != null && value != this.pvSubsystem)
                    isnewdisp = true;

                this.pvSubsystem = value;

                if (isnewdisp)
                    this.pvSubsystem.OnStatusChange += new ServerSubsystemStatusChangeHandler(this.pmOnSubsystemStatusChange);


            }
        }


        public bool IsReferenceTo(cSubsystemReference vRef)
        {
            if (vRef.Name.Trim().ToLower() == this.Name.Trim().ToLower())
                return true;
            else
                return false;
        }

        public bool IsReferenceTo(IServerSubsystem vSS)
        {
            if (vSS.Name.Trim().ToLower() == this.Name.Trim().ToLower())
                return true;
            else
                return false;
        }

        public bool IsLoaded
        {
            get
            {
                if (this.Subsystem != null)
                    return true;
                else
                    return false;
            }
        }

        /// <summary>
        /// A source whose type is Unknown counts as not loadable.
        /// </summary>
        public bool IsLoadable
        {
            get
            {
                if (this.Source != null && this.Source.SourceType != eSubsystemSourceType.Unknown )
                    return true;
                else
                    return false;
            }
        }

        public void Load()
        {
            if (!this.IsLoaded)
            {

                this.pvSubsystem = this.Source.GenerateSubsystemInstance();

                // The load event fires before the status handler is attached below, so status
                // changes raised inside load handlers aren't relayed.
                if (this.peOnSubsystemLoad != null)
                    this.peOnSubsystemLoad(this, null);

                this.Subsystem.OnStatusChange += new ServerSubsystemStatusChangeHandler(this.pmOnSubsystemStatusChange);
                
                
            }
        }

        public void Unload()
        {
            if (this.IsLoaded)
            {
                // Disposing before unhooking lets status changes raised during disposal still be
                // relayed.
                this.pvSubsystem.Dispose();
                this.pvSubsystem.OnStatusChange -= new ServerSubsystemStatusChangeHandler(this.pmOnSubsystemStatusChange);
                this.pvSubsystem = null;

                if (this.peOnSubsystemUnload != null)
                    this.peOnSubsystemUnload(this, null);
            }
        }



        /// <summary>
        /// The old and new statuses are dropped; listeners get only this reference as sender.
        /// </summary>
        private void pmOnSubsystemStatusChange(IServerSubsystem vServerApp, eServerSubsystemStatus vOldStatus, eServerSubsystemStatus vCurrentStatus)
        {
            if (this.peOnSubsystemStatusChange != null)
                this.peOnSubsystemStatusChange(this, null);
        }


    }
}
