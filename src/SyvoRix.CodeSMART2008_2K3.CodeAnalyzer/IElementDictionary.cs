/*
 * Keeps IElement values under object keys on top of DictionaryBase. The base supplies storage,
 * Count and Clear, while this class adds typed access and casts values back to IElement when they
 * are read. Both AddRange overloads feed Add, so a key already present makes them throw partway
 * through, and the pairs added before it remain. GetEnumerator hands out the nested enumerator, so
 * foreach over this class yields IElement values instead of DictionaryEntry pairs.
 */
using System;
using System.Collections;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
    internal class IElementDictionary : DictionaryBase
    {
        public IElementDictionary()
            : base()
        {
        }
        public IElementDictionary(IElementDictionary iElValue) : base()
        {
            AddRange(iElValue);
        }
        public void AddRange(IElementDictionary iElValue)
        {
            // Keys and Values of one Hashtable list entries in the same order, so index i in both
            // arrays names a single pair.
            object[] objKeys = new object[iElValue.Count];
            IElement[] iElValues = new IElement[iElValue.Count];
            iElValue.Keys.CopyTo(objKeys, 0);
            iElValue.Values.CopyTo(iElValues, 0);
            for (int intCount = 0; intCount < iElValue.Count; intCount++)
                Add(objKeys[intCount], iElValues[intCount]);
        }
        public IElementDictionary(object[] objKeys, IElement[] iElValue) : base()
        {
            AddRange(objKeys, iElValue);
        }
        public void AddRange(object[] objKeys, IElement[] iElValues)
        {
            // The loop is bounded by the values array: extra keys are ignored, and a shorter keys
            // array throws IndexOutOfRangeException.
            for (int intCount = 0; intCount < iElValues.Length; intCount++)
                Add(objKeys[intCount], iElValues[intCount]);
        }
        public IElement this[object objKey]
        {
            get
            {
                return (IElement) Dictionary[objKey];
            }
            set
            {
                // Unlike Add, assigning through the indexer replaces an existing key's value
                // instead of throwing.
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
        public void Add(object objKey, IElement iElValue)
        {
            Dictionary.Add(objKey, iElValue) ;
        }
        public bool ContainsKey(object objKey)
        {
            return Dictionary.Contains(objKey);
        }
        public void CopyTo(IElement[] iElArray, int intIndex)
        {
            // Copies the values only, starting at intIndex in the target; the keys are dropped.
            Dictionary.Values.CopyTo(iElArray, intIndex);
        }
        public void Remove(object objKey)
        {
            Dictionary.Remove(objKey);
        }
        public IElementEnumerator GetEnumerator()
        {
            return new IElementEnumerator(this);
        }
        public class IElementEnumerator : IDictionaryEnumerator
        {
            private IDictionaryEnumerator iDiBaseEnumerator;
            public IElementEnumerator(IElementDictionary iElMappings)
            {
                // The IDictionary cast reaches the base enumerator over the inner table. Calling
                // GetEnumerator on the typed class would build another IElementEnumerator and
                // recurse without end.
                iDiBaseEnumerator = ((IDictionary) iElMappings).GetEnumerator();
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
            public IElement Current
            {
                get
                {
                    // The typed Current gives the entry's value, while the untyped
                    // IEnumerator.Current below gives the boxed DictionaryEntry.
                    return (IElement) iDiBaseEnumerator.Value;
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
