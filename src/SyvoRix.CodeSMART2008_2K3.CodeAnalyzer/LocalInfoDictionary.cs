/*
 * Holds LocalInfo values keyed by object, with DictionaryBase doing the storage and this class
 * casting each value back to LocalInfo when it is read. Both range methods and the copy
 * constructor add one pair at a time, so a repeated key raises an exception after the earlier
 * pairs are in. foreach over it goes through the nested enumerator and receives LocalInfo values.
 */
using System;
using System.Collections;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	internal class LocalInfoDictionary : DictionaryBase
	{
		public LocalInfoDictionary()
			: base()
		{
		}
		public LocalInfoDictionary(LocalInfoDictionary locValue) : base()
		{
			AddRange(locValue);
		}
		public void AddRange(LocalInfoDictionary locValue)
		{
			object[] objKeys = new object[locValue.Count];
			LocalInfo[] locValues = new LocalInfo[locValue.Count];
			locValue.Keys.CopyTo(objKeys, 0);
			locValue.Values.CopyTo(locValues, 0);
			for (int intCount = 0; intCount < locValue.Count; intCount++)
				Add(objKeys[intCount], locValues[intCount]);
		}
		public LocalInfoDictionary(object[] objKeys, LocalInfo[] locValue) : base()
		{
			AddRange(objKeys, locValue);
		}
		public void AddRange(object[] objKeys, LocalInfo[] locValues)
		{
			// objKeys must hold at least as many entries as locValues; each key is matched to the
			// value at the same index.
			for (int intCount = 0; intCount < locValues.Length; intCount++)
				Add(objKeys[intCount], locValues[intCount]);
		}
		public LocalInfo this[object objKey]
		{
			get
			{
				return (LocalInfo) Dictionary[objKey];
			}
			set
			{
				Dictionary[objKey] = value;
			}
		}
		public ICollection Keys
		{
			get
			{
				return Dictionary.Keys;
			}
		}
		public ICollection Values
		{
			get
			{
				return Dictionary.Values;
			}
		}
		public void Add(object objKey, LocalInfo locValue)
		{
			Dictionary.Add(objKey, locValue) ;
		}
		public bool ContainsKey(object objKey)
		{
			// Checks keys only, through the base table's Contains.
			return Dictionary.Contains(objKey);
		}
		public void CopyTo(LocalInfo[] locArray, int intIndex)
		{
			Dictionary.Values.CopyTo(locArray, intIndex);
		}
		public void Remove(object objKey)
		{
			// Removing a key that is absent does nothing.
			Dictionary.Remove(objKey);
		}
		public LocalInfoEnumerator GetEnumerator()
		{
			return new LocalInfoEnumerator(this);
		}
		public class LocalInfoEnumerator : IDictionaryEnumerator
		{
			private IDictionaryEnumerator iDiBaseEnumerator;
			public LocalInfoEnumerator(LocalInfoDictionary locMappings)
			{
				// Casting to IDictionary picks DictionaryBase's own enumerator. Without the cast,
				// this would call the typed GetEnumerator and build enumerators endlessly.
				iDiBaseEnumerator = ((IDictionary) locMappings).GetEnumerator();
			}
			object IDictionaryEnumerator.Key
			{
				get
				{
					return iDiBaseEnumerator.Key;
				}
			}
			object IDictionaryEnumerator.Value
			{
				get
				{
					return iDiBaseEnumerator.Value;
				}
			}
			DictionaryEntry IDictionaryEnumerator.Entry
			{
				get
				{
					return iDiBaseEnumerator.Entry;
				}
			}
			public LocalInfo Current
			{
				get
				{
					// The wrapped enumerator's Value is cast to LocalInfo; the untyped Current
					// below returns the DictionaryEntry instead.
					return (LocalInfo) iDiBaseEnumerator.Value;
				}
			}
			object IEnumerator.Current
			{
				get
				{
					return iDiBaseEnumerator.Current;
				}
			}
			public bool MoveNext()
			{
				return iDiBaseEnumerator.MoveNext();
			}
			bool IEnumerator.MoveNext()
			{
				return iDiBaseEnumerator.MoveNext();
			}
			public void Reset()
			{
				iDiBaseEnumerator.Reset();
			}
			void IEnumerator.Reset()
			{
				iDiBaseEnumerator.Reset();
			}
		}
	}
}
