/*
 * Wraps a cDictionaryList as an IDictionary of string keys to subsystem references, casting stored
 * values back to cSubsystemReference on typed reads. The object-keyed interface members cast keys
 * to string, so any other key type throws InvalidCastException. Adding a reference keys it by its
 * Name at that moment, so a later rename doesn't move the entry.
 */
using System;
using System.Collections;
using AlbeNo.Core.Misc;

namespace AlbeNo.Server.SubsystemManagement
{
	/// <summary>
	/// An IDictionary of Subsystem References, with objects identifiable in terms of a string.
	/// </summary>
	public class cSubsystemReferenceDictionary : IDictionary
	{
		cDictionaryList _dict;

		public cSubsystemReferenceDictionary()
		{
            this._dict = new cDictionaryList();
		}
		#region Implementation of IDictionary
		public bool IsReadOnly {
			get { return this._dict.IsReadOnly; }
		}
		IDictionaryEnumerator IDictionary.GetEnumerator() {
			return this._dict.GetDictionaryEnumerator();
		}
object IDictionary.this[object key] {
			get { return  (this._dict.GetByKey((string)key)); }
			set { this._dict.SetByKey((string)key, value); }
		}
		/// <summary>
		/// The setter stores any cSubsystemReference without checking that its name matches the
		/// key.
		/// </summary>
		public cSubsystemReference this[string key] {
			get { return  ((cSubsystemReference)this._dict.GetByKey(key)); }
			set { this._dict.SetByKey(key, value); }
		}
		public cSubsystemReference this[int index] {
			get { return  ((cSubsystemReference)this._dict.GetByIndex(index)); }
			set { this._dict.SetByIndex(index, value); }
		}
		public void Remove(object key) {
			this._dict.Remove((string)key);
		}
		public void Remove(string key) {
			this._dict.Remove(key);
		}
		public bool Contains(object key) {
			return this._dict.ContainsKey((string)key);
		}
		public bool Contains(string key) {
			return this._dict.ContainsKey(key);
		}
		public void Clear() {
			this._dict.Clear();
		}
		public ICollection Values {
			get { return this._dict.Values; }
		}
		void IDictionary.Add(object key, object value) {
			this._dict.Add((string)key, value);
		}
		/// <summary>
		/// Routes through the explicit interface member, which casts the key back to string.
		/// </summary>
		public void Add(string key, object value) {
			((IDictionary)this).Add(key, value);
		}
		public void Add(cSubsystemReference vSR) {
				this.Add(vSR.Name, vSR);
		}
		/// <summary>
		/// Builds a reference from the instance and source, keyed by the instance's name; the
		/// constructor makes no name check on the source.
		/// </summary>
		public void Add(IServerSubsystem vSS, cSubsystemSource vSSS) {
			
				this.Add(new cSubsystemReference(vSS, vSSS));
		}
		public ICollection Keys {
			get { return this._dict.Keys; }
		}
		public bool IsFixedSize {
			get { return this._dict.IsFixedSize; }
		}
		public bool IsSynchronized {
			get { return this._dict.IsSynchronized; }
		}
		public int Count {
			get { return this._dict.Count; }
		}
		public void CopyTo(Array array, int index) {
			// The target must be a cStringObjectPair array; any other array type throws
			// InvalidCastException.
			this._dict.CopyTo((cStringObjectPair[])array, index);
		}
		public object SyncRoot {
			get { return this._dict.SyncRoot; }
		}
		IEnumerator IEnumerable.GetEnumerator() {
			return this._dict.GetEnumerator();
		}

		#endregion
		
		
		
		// Interesting methods
		public cSubsystemReference GetByKey(string key) {
			return  ((cSubsystemReference)this._dict.GetByKey(key));
		}
		public cSubsystemReference GetByIndex(int index) {
			return  ((cSubsystemReference)this._dict.GetByIndex(index));
		}

		
		/// <summary>
		/// Exposes the internal dictionary
		/// </summary>
		public cDictionaryList InternalDictionary {
			// Changes made through the exposed list bypass this class's typed members.
			get { return this._dict; }
		}
	}
}
