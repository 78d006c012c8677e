/*
 * Keeps LoopStatementEngine items in an ordered list on top of CollectionBase, adding index
 * access, search, insertion and removal, and casting items back when they are read. Unlike the
 * dictionary classes, it allows duplicates and keeps items in the order they were added. Its
 * nested enumerator walks the base list, so foreach over the collection yields LoopStatementEngine
 * items.
 */
using System;
using System.Collections;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
	internal class LoopStatementEngineCollection : CollectionBase
	{
		public LoopStatementEngineCollection()
			: base()
		{
		}
		public LoopStatementEngineCollection(LoopStatementEngineCollection looValue) : base()
		{
			AddRange(looValue);
		}
		public void AddRange(LoopStatementEngineCollection looValue)
		{
			for (int intCount = 0; intCount < looValue.Count; intCount++)
				Add(looValue[intCount]);
		}
		public LoopStatementEngineCollection(LoopStatementEngine[] looValue) : base()
		{
			AddRange(looValue);
		}
		public void AddRange(LoopStatementEngine[] looValue)
		{
			for (int intCount = 0; intCount < looValue.Length; intCount++)
				Add(looValue[intCount]);
		}
		public LoopStatementEngine this[int intIndex]
		{
			get
			{
				return (LoopStatementEngine) List[intIndex];
			}
			set
			{
				List[intIndex] = value;
			}
		}
		public int Add(LoopStatementEngine looValue)
		{
			// Returns the zero-based index at which the item was appended.
			return List.Add(looValue);
		}
		public bool ContainsKey(LoopStatementEngine looValue)
		{
			// Searches the items with List.Contains, which compares them by Equals.
			return List.Contains(looValue);
		}
		public void CopyTo(LoopStatementEngine[] looArray, int intIndex)
		{
			List.CopyTo(looArray, intIndex);
		}
		public int IndexOf(LoopStatementEngine looValue)
		{
			return List.IndexOf(looValue);
		}
		public void Insert(int intIndex, LoopStatementEngine looValue)
		{
			// intIndex may equal Count, which appends; any larger index throws
			// ArgumentOutOfRangeException.
			List.Insert(intIndex, looValue);
		}
		public void Remove(LoopStatementEngine looValue)
		{
			// Removes the first matching item; CollectionBase throws ArgumentException when no
			// item matches.
			List.Remove(looValue);
		}
		public LoopStatementEngineEnumerator GetEnumerator()
		{
			return new LoopStatementEngineEnumerator(this);
		}
		public class LoopStatementEngineEnumerator : IEnumerator
		{
			private IEnumerator iEnBaseEnumerator;
			public LoopStatementEngineEnumerator(LoopStatementEngineCollection looMappings)
			{
				// The IEnumerable cast reaches CollectionBase's enumerator. Unlike the dictionary
				// enumerators, Current here is the item itself, so the typed and untyped Current
				// agree.
				iEnBaseEnumerator = ((IEnumerable) looMappings).GetEnumerator();
			}
			public LoopStatementEngine Current
			{
				get
				{
					return (LoopStatementEngine) iEnBaseEnumerator.Current;
				}
			}
			object IEnumerator.Current
			{
				get
				{
					return iEnBaseEnumerator.Current;
				}
			}
			public bool MoveNext()
			{
				return iEnBaseEnumerator.MoveNext();
			}
			bool IEnumerator.MoveNext()
			{
				return iEnBaseEnumerator.MoveNext();
			}
			public void Reset()
			{
				iEnBaseEnumerator.Reset();
			}
			void IEnumerator.Reset()
			{
				iEnBaseEnumerator.Reset();
			}
		}
    }
}
