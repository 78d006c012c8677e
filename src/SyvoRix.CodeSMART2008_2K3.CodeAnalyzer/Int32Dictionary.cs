/*
 * Stores int values under object keys in a DictionaryBase table, boxing each int on Add or indexer
 * set and unboxing it on every read. Bulk copies run through Add and stop with an exception at a
 * duplicate key. The nested enumerator wraps the base table's enumerator and unboxes each value,
 * so foreach over this class yields ints.
 */
using System;
using System.Collections;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	internal class Int32Dictionary : DictionaryBase
	{
		public Int32Dictionary()
			: base()
		{
		}
		public Int32Dictionary(Int32Dictionary intValue) : base()
		{
			AddRange(intValue);
		}
		public void AddRange(Int32Dictionary intValue)
		{
			object[] objKeys = new object[intValue.Count];
			int[] intValues = new int[intValue.Count];
			intValue.Keys.CopyTo(objKeys, 0);
			// Each stored value is an int boxed by Add, so it unboxes into the int array.
			intValue.Values.CopyTo(intValues, 0);
			for (int intCount = 0; intCount < intValue.Count; intCount++)
				Add(objKeys[intCount], intValues[intCount]);
		}
		public Int32Dictionary(object[] objKeys, int[] intValue) : base()
		{
			AddRange(objKeys, intValue);
		}
		public void AddRange(object[] objKeys, int[] intValues)
		{
			for (int intCount = 0; intCount < intValues.Length; intCount++)
				Add(objKeys[intCount], intValues[intCount]);
		}
		public int this[object objKey]
		{
			get
			{
				// Unboxes the stored value. A missing key gives null, and the cast then throws
				// NullReferenceException.
				return (int) Dictionary[objKey];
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
		public void Add(object objKey, int intValue)
		{
			Dictionary.Add(objKey, intValue) ;
		}
		public bool ContainsKey(object objKey)
		{
			return Dictionary.Contains(objKey);
		}
		public void CopyTo(int[] intArray, int intIndex)
		{
			// Fills intArray from intIndex onward, so the array needs room for Count values past
			// that index.
			Dictionary.Values.CopyTo(intArray, intIndex);
		}
		public void Remove(object objKey)
		{
			Dictionary.Remove(objKey);
		}
		public Int32Enumerator GetEnumerator()
		{
			return new Int32Enumerator(this);
		}
		public class Int32Enumerator : IDictionaryEnumerator
		{
			private IDictionaryEnumerator iDiBaseEnumerator;
			public Int32Enumerator(Int32Dictionary intMappings)
			{
				iDiBaseEnumerator = ((IDictionary) intMappings).GetEnumerator();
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
			public int Current
			{
				get
				{
					// Unboxes the current entry's value. Reading it before the first MoveNext or
					// after the last throws InvalidOperationException from the base enumerator.
					return (int) iDiBaseEnumerator.Value;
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
