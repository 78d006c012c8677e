/*
 * Maps object keys to IProblem values through DictionaryBase, casting on read and forwarding
 * writes to the inner table. Copying or bulk-adding goes pair by pair through Add, so it throws at
 * the first key already present. The nested enumerator walks the same table and exposes each value
 * typed as IProblem for foreach.
 */
using System;
using System.Collections;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	internal class IProblemDictionary : DictionaryBase
	{
		public IProblemDictionary()
			: base()
		{
		}
		public IProblemDictionary(IProblemDictionary iPrValue) : base()
		{
			AddRange(iPrValue);
		}
		public void AddRange(IProblemDictionary iPrValue)
		{
			// Both arrays are sized from Count and filled from Keys and Values. Their matching
			// order pairs each key with its value by index.
			object[] objKeys = new object[iPrValue.Count];
			IProblem[] iPrValues = new IProblem[iPrValue.Count];
			iPrValue.Keys.CopyTo(objKeys, 0);
			iPrValue.Values.CopyTo(iPrValues, 0);
			for (int intCount = 0; intCount < iPrValue.Count; intCount++)
				Add(objKeys[intCount], iPrValues[intCount]);
		}
		public IProblemDictionary(object[] objKeys, IProblem[] iPrValue) : base()
		{
			AddRange(objKeys, iPrValue);
		}
		public void AddRange(object[] objKeys, IProblem[] iPrValues)
		{
			for (int intCount = 0; intCount < iPrValues.Length; intCount++)
				Add(objKeys[intCount], iPrValues[intCount]);
		}
		public IProblem this[object objKey]
		{
			get
			{
				return (IProblem) Dictionary[objKey];
			}
			set
			{
				// Adds the pair when objKey is new and overwrites the stored value otherwise.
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
		public void Add(object objKey, IProblem iPrValue)
		{
			Dictionary.Add(objKey, iPrValue) ;
		}
		public bool ContainsKey(object objKey)
		{
			return Dictionary.Contains(objKey);
		}
		public void CopyTo(IProblem[] iPrArray, int intIndex)
		{
			Dictionary.Values.CopyTo(iPrArray, intIndex);
		}
		public void Remove(object objKey)
		{
			Dictionary.Remove(objKey);
		}
		public IProblemEnumerator GetEnumerator()
		{
			return new IProblemEnumerator(this);
		}
		public class IProblemEnumerator : IDictionaryEnumerator
		{
			private IDictionaryEnumerator iDiBaseEnumerator;
			public IProblemEnumerator(IProblemDictionary iPrMappings)
			{
				// Cast to IDictionary to get the base table's enumerator; the typed GetEnumerator
				// would return a new IProblemEnumerator instead.
				iDiBaseEnumerator = ((IDictionary) iPrMappings).GetEnumerator();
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
			public IProblem Current
			{
				get
				{
					return (IProblem) iDiBaseEnumerator.Value;
				}
			}
			object IEnumerator.Current
			{
				get
				{
					// Returns the boxed DictionaryEntry, so non-generic enumeration sees pairs
					// while the typed Current sees only values.
					return iDiBaseEnumerator.Current;
				}
			}
			public bool MoveNext()
			{
				// Both MoveNext forms advance the single wrapped enumerator, which throws if the
				// dictionary changed after it was created.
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
