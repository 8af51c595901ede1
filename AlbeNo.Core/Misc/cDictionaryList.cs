/*
 * Keeps string-keyed objects in an OrderedDictionary whose comparer trims keys and ignores case,
 * and passes each call straight through to it; the entries can also be copied out as
 * cStringObjectPair objects.
 */
using System;
using System.Collections;
using System.Collections.Specialized;

namespace AlbeNo.Core.Misc
{
	/// <summary>
	/// A key and the object stored under it
	/// </summary>
	public class cStringObjectPair
	{
		public string Key;
		public object Value;

		public cStringObjectPair( string vKey, object vValue ) { Key = vKey; Value = vValue; }
	}

	/// <summary>
	/// An ordered string-to-object dictionary: keys stay in insertion order and are compared
	/// trimmed and case-insensitively, so " LoggingSystem" and "loggingsystem" are one key. A key
	/// that is not there reads as null.
	/// </summary>
	public class cDictionaryList : IEnumerable
	{
		/// <summary>
		/// Equals and GetHashCode both trim and ignore case, so keys counted as equal also hash
		/// alike: " Key" and "KEY" fall in one bucket and compare equal.
		/// </summary>
		private class cTrimmedKeyComparer : IEqualityComparer
		{
			/// <summary>
			/// The new modifier hides object's static Equals, which has this same signature.
			/// </summary>
			public new bool Equals( object a, object b ) { return string.Equals( ( (string)a ).Trim(), ( (string)b ).Trim(), StringComparison.OrdinalIgnoreCase ); }
			public int GetHashCode( object o ) { return ( (string)o ).Trim().ToLowerInvariant().GetHashCode(); }
		}

		private OrderedDictionary pvItems = new OrderedDictionary( new cTrimmedKeyComparer() );

		/// <summary>
		/// A key equal to one already present, even with different case or spacing, makes
		/// OrderedDictionary throw ArgumentException.
		/// </summary>
		public void Add( string vKey, object vValue ) { pvItems.Add( vKey, vValue ); }
		public void Remove( string vKey ) { pvItems.Remove( vKey ); }
		public bool ContainsKey( string vKey ) { return pvItems.Contains( vKey ); }
		public void Clear() { pvItems.Clear(); }

		public object GetByKey( string vKey ) { return pvItems[ vKey ]; }
		/// <summary>
		/// Replaces the value of an existing key, or adds the key at the end if it is not there.
		/// </summary>
		public void SetByKey( string vKey, object vValue ) { pvItems[ vKey ] = vValue; }
		public object GetByIndex( int vIndex ) { return pvItems[ vIndex ]; }
		public void SetByIndex( int vIndex, object vValue ) { pvItems[ vIndex ] = vValue; }

		public ICollection Keys { get { return pvItems.Keys; } }
		public ICollection Values { get { return pvItems.Values; } }
		public int Count { get { return pvItems.Count; } }
		public bool IsReadOnly { get { return pvItems.IsReadOnly; } }
		public bool IsFixedSize { get { return ( (IDictionary)pvItems ).IsFixedSize; } }
		public bool IsSynchronized { get { return ( (ICollection)pvItems ).IsSynchronized; } }
		public object SyncRoot { get { return ( (ICollection)pvItems ).SyncRoot; } }

		/// <summary>
		/// Copies in insertion order; vArray needs Count free slots starting at vIndex.
		/// </summary>
		public void CopyTo( cStringObjectPair[] vArray, int vIndex )
		{
			foreach ( DictionaryEntry e in pvItems ) vArray[ vIndex++ ] = new cStringObjectPair( (string)e.Key, e.Value );
		}

		public IDictionaryEnumerator GetDictionaryEnumerator() { return pvItems.GetEnumerator(); }
		public IEnumerator GetEnumerator() { return pvItems.GetEnumerator(); }
	}
}
