// Test data: a subsystem the server compiles from this file (ScriptFile source), or loads from an
// assembly the tests build from it (AssemblyFile source). It counts its pulses.
using System;
using AlbeNo.Server.SubsystemManagement;

namespace ScriptedSubsystems
{
	public class PulseCounterSystem : cServerSubsystemBase
	{
		public int Pulses;

		protected override void pmInitialize() { }
		protected override void pmStart() { }
		protected override void pmStop() { }
		protected override void pmDispose() { }
		protected override void pmPulse(DateTime vPulseTime, TimeSpan vElapsedTime) { Pulses++; }
		protected override string pmGetName() { return "PulseCounterSystem"; }
		protected override string ppShortName { get { return "COUNTER"; } }
		protected override cSubsystemReference pmCreateReference() { return new cSubsystemReference(this, cSubsystemSource.FromUnknownSource(pmGetName())); }
		protected override cSubsystemReference[] ppSubsystemDependencies { get { return new cSubsystemReference[0]; } }
	}
}
